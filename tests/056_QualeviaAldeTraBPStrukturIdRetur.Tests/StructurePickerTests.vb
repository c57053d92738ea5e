Imports System.Windows.Forms
Imports Xunit

''' <summary>The structure picker as the project filter starts it.</summary>
Public Class StructurePickerTests

    ''' <summary>
    ''' Flattens the tree depth-first, each node before its children, so the expected array reads
    ''' S1, S2, S3 and then S4 (Tiefbau under the root comes after the whole Hochbau branch).
    ''' </summary>
    Private Shared Function AllNodes(nodes As TreeNodeCollection) As IEnumerable(Of TreeNode)
        Return nodes.Cast(Of TreeNode).SelectMany(Function(n) {n}.Concat(AllNodes(n.Nodes)))
    End Function

    <Fact>
    Public Sub PicksAStructureNode()
        ' FillStructure deletes and re-inserts the rows, so each test gets the same five nodes
        ' even after WithoutAStructureThereIsNothingToPick has emptied the table.
        TestSetup.FillStructure()
        ' The StrukturID set before the start decides the preselected node, which the answer reads
        ' back as S3.
        Dim picker As New clsStrukturIdReturn With {.StrukturID = 3}
        Dim preselected As String = Nothing
        Dim tree As String() = Nothing
        Dim shown As Boolean
        Dim messages = TestSetup.Run(Sub() shown = picker.Start_Struktur_Auswahl(),
            Sub(dialog)
                Dim view = TestSetup.Find(Of TreeView)(dialog, "TreeGruppen")
                preselected = view.SelectedNode.Name
                ' Each node is recorded as Name, Text and Tag, for example "S3 Schulen
                ' 3;take_yes".
                tree = AllNodes(view.Nodes).Select(Function(n) n.Name & " " & n.Text & " " & CStr(n.Tag)).ToArray
                ' Find with True searches every level by key; Single throws if S4 is missing or
                ' doubled, and Run then closes the dialog and fails the test.
                view.SelectedNode = view.Nodes.Find("S4", True).Single
                ' The tree, OK and Abbrechen lie inside the window, as Mono's font scaling leaves it.
                For Each name As String In {"TreeGruppen", "cmdOK", "cmdCancel"}
                    Assert.True(dialog.ClientRectangle.Contains(TestSetup.Find(Of Control)(dialog, name).Bounds), name & " lies outside the window")
                Next
                TestSetup.Find(Of Button)(dialog, "cmdOK").PerformClick()
            End Sub)
        Assert.True(shown)
        Assert.Equal("S3", preselected)
        ' The archive is left out. Without a licence of the user administration every node may be
        ' taken, whatever USER.BP3DB grants.
        Assert.Equal({"S1 Projektorganisation 1;take_yes", "S2 Hochbau 2;take_yes", "S3 Schulen 3;take_yes", "S4 Tiefbau 4;take_yes"}, tree)
        Assert.True(picker.OK_Pressed)
        ' The result is the node chosen in the answer (4), not the preselected 3.
        Assert.Equal(4, picker.StrukturID)
        Assert.Equal("Tiefbau", picker.StrukturBezeichnung)
        ' The login that the picker does first stops at the licence server.
        Assert.NotEmpty(messages)
        Assert.All(messages, Sub(m) Assert.Contains("Lizenzdatei nicht gefunden!", m))
    End Sub

    <Fact>
    Public Sub CancelKeepsTheStructure()
        TestSetup.FillStructure()
        Dim picker As New clsStrukturIdReturn With {.StrukturID = 2, .StrukturBezeichnung = "Hochbau"}
        TestSetup.Run(Sub() picker.Start_Struktur_Auswahl(),
            Sub(dialog)
                ' With no node selected, Abbrechen must leave the values the picker was given.
                TestSetup.Find(Of TreeView)(dialog, "TreeGruppen").SelectedNode = Nothing
                TestSetup.Find(Of Button)(dialog, "cmdCancel").PerformClick()
            End Sub)
        Assert.False(picker.OK_Pressed)
        Assert.Equal(2, picker.StrukturID)
        Assert.Equal("Hochbau", picker.StrukturBezeichnung)
    End Sub

    <Fact>
    Public Sub WithoutAStructureThereIsNothingToPick()
        ' No answer is passed, because with no structure rows no dialog is expected to open.
        TestSetup.Execute(TestSetup.ProjektDB, "DELETE FROM Projektverwaltung")
        Dim picker As New clsStrukturIdReturn
        Dim shown As Boolean = True
        Dim messages = TestSetup.Run(Sub() shown = picker.Start_Struktur_Auswahl())
        Assert.False(shown)
        ' The last message is checked, because the login's licence messages come first.
        Assert.Equal("Keine Projektstruktur vorhanden.", messages.Last)

        ' NoMessage drops only the message; the start still reports False.
        picker.NoMessage = True
        messages = TestSetup.Run(Sub() shown = picker.Start_Struktur_Auswahl())
        Assert.False(shown)
        Assert.DoesNotContain("Keine Projektstruktur vorhanden.", messages)
        Assert.False(picker.OK_Pressed)
    End Sub
End Class
