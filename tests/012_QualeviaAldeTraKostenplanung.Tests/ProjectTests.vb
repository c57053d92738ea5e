Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' The projects of the main window: new, save, change, delete through the project control, and the
''' project tree with its filter combo, the project filter and the structure filter.
''' </summary>
Public Class ProjectTests

    ''' <summary>
    ''' Named looks through all nested controls of the form and needs exactly one named tvProjekte,
    ''' because Single throws on none or several.
    ''' </summary>
    Private Shared Function Tree(form As frmStart) As TreeView
        Return MainWindowUser.Named(Of TreeView)(form, "tvProjekte")
    End Function

    ''' <summary>
    ''' Only the top-level nodes are read, one per project, named "P" and the project's ID, so a
    ''' filter's effect shows in which names remain.
    ''' </summary>
    Private Shared Function ProjectNodes(form As frmStart) As String()
        Return Tree(form).Nodes.Cast(Of TreeNode).Select(Function(n) n.Name).ToArray()
    End Function

    ''' <summary>
    ''' SingleOrDefault gives Nothing when no project has this number (the deletion test relies on
    ''' that) and throws when several have it.
    ''' </summary>
    Private Shared Function ProjectRow(proNr As String) As Hashtable
        Return Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KplTestData.ProjektDB, "SELECT * FROM Projekt WHERE ProNr = '" & proNr & "'").SingleOrDefault()
    End Function

    ''' <summary>
    ''' "Projekt neu" and "Projekt speichern" go through the project control's number and name; the
    ''' saved row must then be the tree's selected node.
    ''' </summary>
    <Fact>
    Public Sub NewProjectIsSavedAndSelectedInTheTree()
        ' The Finally deletes the row by its number even when an assertion fails, so a later run
        ' can create the same project again.
        Try
            Dim selected As String = Nothing
            Dim nodeText As String = Nothing
            ' No step is queued, so any message box during the job is closed, counted as
            ' unexpected and fails Run.
            Call New MainWindowUser().Run(
                Sub(form)
                    MainWindowUser.Click(form, "mnuProjektNeu")
                    Dim control = MainWindowUser.Member(Of Axbp_Pro.Axbp_Projekt)(form, "Axbp_Projekt1")
                    control.sProjNum = "2031-07"
                    control.sProjBez = "Turnhalle"
                    MainWindowUser.Click(form, "mnuProjektSpeichern")
                    ' The tree is read inside the job, because Run closes the main window before
                    ' returning.
                    selected = Tree(form).SelectedNode.Name
                    nodeText = Tree(form).SelectedNode.Text
                End Sub)
            Dim row As Hashtable = ProjectRow("2031-07")
            Assert.Equal("Turnhalle", row("PROBEZ"))
            ' A saved row with ID 57, for example, must be selected as node "P57".
            Assert.Equal("P" & CStr(row("ID")), selected)
            ' The node text is the number and the name with three spaces between them.
            Assert.Equal("2031-07   Turnhalle", nodeText)
        Finally
            TestSetup.Execute(KplTestData.ProjektDB, "DELETE FROM Projekt WHERE ProNr = ?", "2031-07")
        End Try
    End Sub

    ''' <summary>"Projekt ändern" opens the number for editing; saving writes number and name and renames the node.</summary>
    <Fact>
    Public Sub ChangedProjectIsSaved()
        Using projekt As New KplTestData.Projekt(131, "2031-01")
            Dim numberEditable As Boolean
            Dim nodeText As String = Nothing
            Call New MainWindowUser().Run(
                Sub(form)
                    Tree(form).SelectedNode = Tree(form).Nodes("P131")
                    Dim control = MainWindowUser.Member(Of Axbp_Pro.Axbp_Projekt)(form, "Axbp_Projekt1")
                    ' The number field is the first TextBox of the control's own control; it must
                    ' stay locked until "Projekt ändern".
                    Dim number As TextBox = DirectCast(control.GetOcx(), Control).Controls.OfType(Of TextBox)().First()
                    Assert.False(number.Enabled)
                    MainWindowUser.Click(form, "mnuProjektAendern")
                    numberEditable = number.Enabled
                    control.sProjNum = "2031-01a"
                    control.sProjBez = "Umbau Turnhalle"
                    MainWindowUser.Click(form, "mnuProjektSpeichern")
                    nodeText = Tree(form).Nodes("P131").Text
                End Sub)
            Try
                Assert.True(numberEditable)
                Assert.Equal("Umbau Turnhalle", ProjectRow("2031-01a")("PROBEZ"))
                Assert.Equal("2031-01a   Umbau Turnhalle", nodeText)
            Finally
                ' The project now carries the changed number, so it is removed by "2031-01a"
                ' rather than by the number it was made with.
                KplTestData.RemoveProject("2031-01a")
            End Try
        End Using
    End Sub

    ''' <summary>A save that fails with an error (the project file is away, the control raises it) does not show the name as saved.</summary>
    <Fact>
    Public Sub FailedSaveKeepsTheOldNameInTheTree()
        Using projekt As New KplTestData.Projekt(141, "2041-01")
            Dim nodeText As String = Nothing
            Call New MainWindowUser().Run(
                Sub(form)
                    Tree(form).SelectedNode = Tree(form).Nodes("P141")
                    Dim control = MainWindowUser.Member(Of Axbp_Pro.Axbp_Projekt)(form, "Axbp_Projekt1")
                    AddHandler DirectCast(control.GetOcx(), bp_Pro.bp_ProjektStandIn).ErrorSave, Sub(ByRef oErr As Object) Throw DirectCast(oErr, Exception)
                    control.sProjBez = "Umbau"
                    ' With the database file moved away the save cannot write; the Finally moves
                    ' it back even if the click throws, so later tests find it.
                    IO.File.Move(KplTestData.ProjektDB, KplTestData.ProjektDB & ".weg")
                    Try
                        MainWindowUser.Click(form, "mnuProjektSpeichern")
                    Finally
                        IO.File.Move(KplTestData.ProjektDB & ".weg", KplTestData.ProjektDB)
                    End Try
                    nodeText = Tree(form).Nodes("P141").Text
                    ' The change is dropped, so that closing asks nothing.
                    control.bDirty = False
                End Sub)
            ' "Testprojekt" is the name the project had before the change, so the node still shows
            ' the old name after the failed save.
            Assert.Equal("2041-01   Testprojekt", nodeText)
        End Using
    End Sub

    ''' <summary>
    ''' Deleting a project with all its modules removes the row even though an estimate hangs under
    ''' it.
    ''' </summary>
    <Fact>
    Public Sub DeletingAProjectWithAllModulesRemovesIt()
        Using projekt As New KplTestData.Projekt(132, "2031-02")
            projekt.Schaetzung(1321, "DIN06", "Kostenrahmen")
            Dim nodes As String() = Nothing
            Dim user As New MainWindowUser
            ' The step matches only a message box whose text holds the project number, so a
            ' confirmation about another project would stay unanswered and be counted as
            ' unexpected.
            user.Answer("Yes", "2031-02")
            user.Run(Sub(form)
                         Tree(form).SelectedNode = Tree(form).Nodes("P132")
                         MainWindowUser.Click(form, "mnuProjektLoeschenAlleModule")
                         nodes = ProjectNodes(form)
                     End Sub)
            ' Messages keeps the texts in the order the boxes appeared; the last one is the
            ' confirmation answered above.
            Assert.Contains("wirklich löschen", user.Messages.Last())
            Assert.Null(ProjectRow("2031-02"))
            Assert.DoesNotContain("P132", nodes)
            ' P11 must remain, which shows the tree was rebuilt with the other projects rather
            ' than emptied.
            Assert.Contains("P11", nodes)
        End Using
    End Sub

    <Fact>
    Public Sub DeletingTheCostPlanningOfAProjectKeepsTheProject()
        Using projekt As New KplTestData.Projekt(133, "2031-03")
            projekt.Schaetzung(1331, "DIN06", "Kostenrahmen")
            projekt.Schaetzung(1332, "DIN06", "Kostenschätzung")
            Dim user As New MainWindowUser
            ' Only one confirmation is expected for both estimates; a second question would be
            ' unexpected and fail Run.
            user.Answer("Yes", "GELÖSCHT")
            user.Run(Sub(form)
                         Tree(form).SelectedNode = Tree(form).Nodes("P133")
                         MainWindowUser.Click(form, "mnuProjektLoeschenKostenplanung")
                     End Sub)
            Assert.NotNull(ProjectRow("2031-03"))
            ' Both estimates' BKBNet rows must be gone while the project row stays.
            Assert.Empty(Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KplTestData.ProjektDB, "SELECT ID FROM BKBNet WHERE ProjektID = 133"))
        End Using
    End Sub

    ''' <summary>A number typed in the filter combo (Enter) shows the projects whose number starts so, and is kept in the filter list.</summary>
    <Fact>
    Public Sub FilterComboShowsTheMatchingProjects()
        Using a As New KplTestData.Projekt(134, "2032-01"), b As New KplTestData.Projekt(135, "2033-01")
            Try
                Dim nodes As String() = Nothing
                Dim all As String() = Nothing
                Call New MainWindowUser().Run(
                    Sub(form)
                        Dim combo = MainWindowUser.Named(Of ComboBox)(form, "cmbProFilter")
                        ' The trailing asterisk takes projects whose number starts with "2032", so
                        ' 2033-01 drops out.
                        combo.Text = "2032*"
                        ' Call invokes the KeyUp handler directly with Enter, as the combo would
                        ' on that key.
                        MainWindowUser.Call(form, "cmbProFilter_KeyUp", combo, New KeyEventArgs(Keys.Enter))
                        nodes = ProjectNodes(form)
                        ' Choosing the first entry shows all projects again.
                        combo.SelectedIndex = 0
                        all = ProjectNodes(form)
                    End Sub)
                Assert.Equal({"P134"}, nodes)
                Assert.Contains("P11", all)
                Assert.Contains("P135", all)
                ' Stored filters are joined by Chr(158), as the next test writes them; the new
                ' entry "2032" ends the list without its asterisk.
                Assert.EndsWith(Chr(158) & "2032", Bechwin_Eintrag("Projektfilter", "ALLGEMEIN", ""))
            Finally
                ' The stored filter list is emptied so other tests start without saved filters.
                Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", "")
            End Try
        End Using
    End Sub

    ''' <summary>The project filter dialog offers the stored filters; the one chosen filters the tree.</summary>
    <Fact>
    Public Sub ProjectFilterDialogFiltersTheTree()
        Using a As New KplTestData.Projekt(136, "2034-01"), b As New KplTestData.Projekt(137, "2035-01")
            ' Two stored filters, "2035" before "2034"; the dialog lists them in that order after
            ' its "no filter" entry.
            Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", Chr(158) & "2035" & Chr(158) & "2034")
            Try
                Dim offered As String() = Nothing
                Dim nodes As String() = Nothing
                Dim comboText As String = Nothing
                Dim user As New MainWindowUser
                user.OnForm(Of frmProjektfilter)(
                    Sub(dialog)
                        Dim combo = MainWindowUser.Named(Of ComboBox)(dialog, "cmbProFilter")
                        offered = combo.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
                        ' Index 0 is "--- Kein Projektfilter ---", 1 is "2035", so 2 chooses
                        ' "2034" and the tree must keep only P136.
                        combo.SelectedIndex = 2
                        MainWindowUser.Named(Of Button)(dialog, "btnOk").PerformClick()
                    End Sub)
                user.Run(Sub(form)
                             ' The button opens frmProjektfilter modally; the queued step answers
                             ' it, and the tree is read once the click returns.
                             MainWindowUser.Click(form, "btnProFilter")
                             nodes = ProjectNodes(form)
                             comboText = MainWindowUser.Named(Of ComboBox)(form, "cmbProFilter").Text
                         End Sub)
                Assert.Equal({"--- Kein Projektfilter ---", "2035", "2034"}, offered)
                Assert.Equal({"P136"}, nodes)
                Assert.Equal("2034", comboText)
            Finally
                Bechwin_Schreiben("Projektfilter", "ALLGEMEIN", "")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The structure filter (ribbon) shows the projects of the structure picked in 056's picker and of
    ''' its sub-structures, and names it above the tree; its button switches it off again.
    ''' </summary>
    <Fact>
    Public Sub StructureFilterShowsTheProjectsOfAStructure()
        ' The structures form a tree: 901 at the root, 902 and 904 under it, 903 under 902; LfdNr
        ' reuses the ID as the sort order.
        For Each node In {(901, "Projektorganisation", 0), (902, "Hochbau", 901), (903, "Schulen", 902), (904, "Tiefbau", 901)}
            TestSetup.Execute(KplTestData.ProjektDB, "INSERT INTO Projektverwaltung (ID, StrukturBez, ParentKey, LfdNr) VALUES (?, ?, ?, ?)", node.Item1, node.Item2, node.Item3, node.Item1)
        Next
        Try
            ' The school project sits in 903, under the structure to be picked; the road project
            ' sits in 904, outside it.
            Using school As New KplTestData.Projekt(138, "2036-01", strukturId:=903), road As New KplTestData.Projekt(139, "2036-02", strukturId:=904)
                Dim filtered As String() = Nothing
                Dim label As String = Nothing
                Dim all As String() = Nothing
                Dim user As New MainWindowUser
                ' OnForm of Form matches any modal form, so the step first checks the name to be
                ' sure it is the picker.
                user.OnForm(Of Form)(
                    Sub(picker)
                        Assert.Equal("frmMain", picker.Name)
                        Dim view = MainWindowUser.Named(Of TreeView)(picker, "TreeGruppen")
                        ' Picking S902 must show P138 through its sub-structure 903 and leave out
                        ' P139.
                        view.SelectedNode = view.Nodes.Find("S902", True).Single()
                        MainWindowUser.Named(Of Button)(picker, "cmdOK").PerformClick()
                    End Sub)
                user.Run(Sub(form)
                             MainWindowUser.Click(form, "RibbonButtonStrukturfilterKPLStartBearbeiten2")
                             filtered = ProjectNodes(form)
                             label = MainWindowUser.Named(Of Label)(form, "lblHutStrukturBez").Text
                             Assert.True(MainWindowUser.Named(Of Button)(form, "btnDelStrukturfilter").Visible)
                             MainWindowUser.Click(form, "btnDelStrukturfilter")
                             all = ProjectNodes(form)
                             Assert.False(MainWindowUser.Named(Of Label)(form, "lblHutStrukturBez").Visible)
                         End Sub)
                ' Projects of no structure are shown too (the default of ShowUnassignedProjects).
                Assert.Contains("P138", filtered)
                Assert.DoesNotContain("P139", filtered)
                Assert.Contains("Hochbau", label)
                Assert.Contains("P11", all)
                Assert.Contains("P139", all)
            End Using
        Finally
            ' Every Projektverwaltung row is deleted, also when the projects fail to be created,
            ' so the structures do not leak into other tests.
            TestSetup.Execute(KplTestData.ProjektDB, "DELETE FROM Projektverwaltung")
        End Try
    End Sub
End Class
