Imports System.IO
Imports bp_Runtime
Imports bpEleKatBase.bpEleKat
Imports bpEleKatDB
Imports torviNex
Imports Xunit

''' <summary>
''' The catalogue window's services: the copy window, positions from a master LB, handing elements
''' back to the calling program, imports, price changes, options, grid layout, info and the cache.
''' </summary>
Public Class DiensteTests

    ''' <summary>
    ''' Messages from bp_Post, each stored as receiver, sender, tag. Access is locked because
    ''' Receive and Messages may run on different threads while WaitFor polls.
    ''' </summary>
    Private _Received As New List(Of String())

    Public Sub New()
        ' xUnit creates a new instance for each test, so the catalogue is set up again before
        ' every test.
        TestSetup.SiradosCatalogue()
    End Sub

    ''' <summary>
    ''' What a calling program receives through its post: receiver, sender and the message.
    ''' </summary>
    Private Sub Receive(ByRef eSenderType As enumPOST_SenderType, ByRef sSenderSubType As String, ByRef lSenderID As Integer, ByRef eReceiverType As enumPOST_ReceiverType, ByRef sReceiverSubType As String, ByRef lReceiverID As Integer, ByRef eMessageType As enumPOST_MessageType, ByRef lMessageID As Integer, ByRef bMessageToNetwork As Boolean, ByRef sDB_Source As String, ByRef sDB_IDList As String, ByRef vTag As Object, ByRef eCLIP_StorageArea As enumCLIP_StorageArea, ByRef bSendBack As Boolean)
        SyncLock _Received
            ' Only the subtypes and the tag are kept. Index 0 is the receiver that Messages
            ' filters on, and index 2 holds the tag, for example the elements' XML.
            _Received.Add({sReceiverSubType, sSenderSubType, CStr(vTag)})
        End SyncLock
    End Sub

    Private Function Messages(receiver As String) As List(Of String())
        SyncLock _Received
            ' ToList copies the matches inside the lock, so callers iterate a snapshot while more
            ' messages may arrive.
            Return _Received.Where(Function(m) m(0) = receiver).ToList()
        End SyncLock
    End Function

    <Fact>
    Public Sub TakeSendsTheSelectedElementsAndAGetelementsRequestIsAnswered()
        ' This bp_Post receives what the window sends. The handler is removed in Finally so this
        ' instance's list gets nothing after the test.
        Dim post As bp_Post = New bp_Post
        AddHandler post.PostReceive, AddressOf Receive
        Try
            Dim guid As String
            ' ReceiverName sends Übernehmen to KOSTENPLANUNG. The sender subtype is expected to be
            ' ELEMENTENET.
            Using form As FormElementKatalog = TestSetup.Open(Sub(f) f.ReceiverName = "KOSTENPLANUNG")
                Dim tree As EleTreeGrid = TestSetup.Tree(form)
                TestSetup.SelectRow(tree, TestSetup.RowOf(tree, "1012.100"))
                ' The GUID is read while its row is selected, for the getelements request below.
                guid = tree.SelectedElement.Item.GUID
                TestSetup.Click(form, "RibbonButtonTake")
                Dim taken As String() = Messages("KOSTENPLANUNG").Single()
                Assert.Equal("ELEMENTENET", taken(1))
                Dim kat As New ClassElementKatalog
                ' The tag carries the taken elements as XML, which a new ClassElementKatalog reads
                ' back. 128.0 is the price the element is expected to carry.
                kat.DeserializeElementeFromXml(taken(2))
                Assert.Equal({"1012.100"}, kat.StartElement.Item.Children.Select(Function(c) c.Nummer))
                Assert.Equal(128.0, kat.StartElement.Item.Children(0).Preis)

                ' Another program asks the running catalogue for elements by their GUIDs.
                post.PostSend(enumPOST_SenderType.enumPOST_Sender_ApplicationExe, "AVA", 0, enumPOST_ReceiverType.enumPOST_Receiver_ApplicationExe, "BPELESTARTER", 0, enumPOST_MessageType.enumPOST_Message_info, 0, False, Nothing, Nothing, "getelements=" & guid & ";unbekannt", 0, False, False)
                ' The answer is awaited by polling until an AVA message holds 1012.100.
                TestSetup.WaitFor(Function() Messages("AVA").Any(Function(m) m(2).Contains("1012.100")))
                kat = New ClassElementKatalog
                kat.DeserializeElementeFromXml(Messages("AVA").First(Function(m) m(2).Contains("1012.100"))(2))
                Assert.Equal({"1012.100"}, kat.StartElement.Item.Children.Select(Function(c) c.Nummer))

                ' Take and exit sends and closes the window.
                TestSetup.Click(form, "RibbonButtonTakeExit")
                ' TakeExit sends a second message to the same receiver and then closes or hides
                ' the window.
                Assert.Equal(2, Messages("KOSTENPLANUNG").Count)
                Assert.True(form.IsDisposed OrElse Not form.Visible)
            End Using
        Finally
            RemoveHandler post.PostReceive, AddressOf Receive
        End Try
    End Sub

    ''' <summary>
    ''' The element that the caller names (elenr=) is selected at the start, and Übernehmen hands it
    ''' back without a click on its row.
    ''' </summary>
    <Fact>
    Public Sub TakeSendsTheElementTheCallerPreselected()
        Dim post As bp_Post = New bp_Post
        AddHandler post.PostReceive, AddressOf Receive
        Try
            ' InitialSelectedNummer is set in Open's callback together with the receiver. Take
            ' then sends 1012.100 even though no row was clicked.
            Using form As FormElementKatalog = TestSetup.Open(Sub(f)
                                                                  f.ReceiverName = "KOSTENPLANUNG"
                                                                  f.InitialSelectedNummer = "1012.100"
                                                              End Sub)
                TestSetup.Click(form, "RibbonButtonTake")
                Dim kat As New ClassElementKatalog
                kat.DeserializeElementeFromXml(Messages("KOSTENPLANUNG").Single()(2))
                Assert.Equal({"1012.100"}, kat.StartElement.Item.Children.Select(Function(c) c.Nummer))
            End Using
        Finally
            RemoveHandler post.PostReceive, AddressOf Receive
        End Try
    End Sub

    <Fact>
    Public Sub PositionsOfAMasterLBAreTakenFromTheSharedClipboard()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            TestSetup.SelectRow(tree, TestSetup.RowOf(tree, "1012.100"))
            TestSetup.Invoke(form, "BechFlexTree_DoubleClick", tree, EventArgs.Empty)
            Dim detail As EleDetailGrid = TestSetup.Detail(form)

            ' A drop from the master-text program: it leaves the LB and the IDs on the clipboard.
            Dim clip As bp_Clip = New bp_Clip
            ' The clipboard is filled as the asserts expect from the master-text program: module
            ' LBS, the LB file, and the ID list with Chr(158) after each ID, stored in IPC_STG.
            clip.sModul = "LBS"
            clip.sFile = WinPfad("LB") & "012_HOC.BP3LB"
            clip.sIDList = "4" & Chr(158)
            clip.SetData(enumCLIP_StorageArea.IPC_STG)
            ' The drop targets the row of 1012.120.10. A second position with that number is
            ' expected under 1012.120.
            TestSetup.Invoke(form, "BechFlexDetail_DragDropExternal", TestSetup.RowOf(detail, "1012.120.10"))
            Application.DoEvents()
            Dim porenbeton As ClassInnerItem = TestSetup.Loaded().ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.120")
            ' The master text as a new position with the price of the LB's column 2.
            Dim taken As ClassInnerItem() = porenbeton.Children.Where(Function(c) c.Nummer = "1012.120.10").Select(Function(c) c.Item).ToArray()
            ' Two children with that number: the one already there and a new, separate item
            ' (NotSame). Both are priced 70.0.
            Assert.Equal(2, taken.Length)
            Assert.NotSame(taken(0), taken(1))
            Assert.All(taken, Sub(i) Assert.Equal(70.0, i.Preis))

            ' The master-text browser, opened from the window, hands over a heading and a position.
            TestSetup.Click(form, "RibbonButtonNeuePosition")
            clip.sModul = "LBS"
            ' The asserts expect ID 1 to give the heading Mauerwerk and ID 3 a second 1012.110.20
            ' under 1012.110.
            clip.sIDList = "1" & Chr(158) & "3" & Chr(158)
            clip.SetData(enumCLIP_StorageArea.BothDBs)
            TestSetup.SelectRow(detail, TestSetup.RowOf(detail, "1012.110.20"))
            TestSetup.Invoke(form, "clsStamm_Takedata", enumCLIP_StorageArea.BothDBs)
            Application.DoEvents()
            Dim ks As ClassInnerItem = TestSetup.Loaded().ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.110")
            Assert.Contains(ks.Children, Function(c) c.Kurztext = "Mauerwerk" AndAlso TypeOf c.Item Is ClassInnerUeberschrift)
            Assert.Equal(2, ks.Children.Where(Function(c) c.Nummer = "1012.110.20").Count)
            ' The clipboard entry is used up.
            Assert.Equal("", clip.GetData(enumCLIP_StorageArea.BothDBs))

            ' A browser that hands over from a thread of its own, twice, while the window is busy:
            ' each take is pasted with its own texts.
            TestSetup.SelectRow(detail, TestSetup.RowOf(detail, "1012.120.10"))
            clip.sModul = "LBS"
            clip.sFile = WinPfad("LB") & "012_HOC.BP3LB"
            ' Counted before the threaded takes, to check that exactly one more Mauerwerk row
            ' appears.
            Dim headings As Integer = TestSetup.Rows(detail).Where(Function(r) r = "Mauerwerk").Count
            ' Both takes write the same clipboard and call the handler from this thread. ID 3 must
            ' add exactly one 1012.110.20 under 1012.120, and ID 1 exactly one heading, so neither
            ' take may use the other's IDs.
            Dim takes As New Threading.Thread(Sub()
                                                  For Each id As String In {"3", "1"}
                                                      clip.sIDList = id & Chr(158)
                                                      clip.SetData(enumCLIP_StorageArea.BothDBs)
                                                      TestSetup.Invoke(form, "clsStamm_Takedata", enumCLIP_StorageArea.BothDBs)
                                                  Next
                                              End Sub)
            takes.Start()
            ' Join's result is ignored. WaitFor is what requires the thread to end.
            takes.Join(2000)
            TestSetup.WaitFor(Function() Not takes.IsAlive)
            porenbeton = TestSetup.Loaded().ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.120")
            Assert.Equal(1, porenbeton.Children.Where(Function(c) c.Nummer = "1012.110.20").Count)
            Assert.Equal(headings + 1, TestSetup.Rows(detail).Where(Function(r) r = "Mauerwerk").Count)
        End Using
    End Sub

    <Fact>
    Public Sub TheCopyWindowHandsElementsToTheCatalogue()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            TestSetup.Invoke(form, "BechFlexTree_MouseClick", tree, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            TestSetup.SelectRow(tree, TestSetup.Rows(tree).IndexOf("Eigene") + 1)
            ' The copy window is kept in the private field _CopyWindow, which is read by
            ' reflection.
            TestSetup.Click(form, "RibbonButtonCopyWindow")
            Dim copyWindow As FormCopyWindow = CType(TestSetup.Field(form, "_CopyWindow"), FormCopyWindow)
            Assert.True(copyWindow.Visible)
            Dim copyTree As EleTreeGrid = CType(TestSetup.Field(copyWindow, "EleTreeGrid1"), EleTreeGrid)
            TestSetup.SelectRow(copyTree, TestSetup.RowOf(copyTree, "1012.100"))
            ' Take adds the element selected in the copy window under the catalogue row selected
            ' before, Eigene.
            TestSetup.Invoke(copyWindow, "C1CommandTake_Click", Nothing, Nothing)
            Assert.Equal({"1012.100"}, TestSetup.Loaded().StartElement.Item.Children.First(Function(c) c.Kurztext = "Eigene").Item.Children.Select(Function(c) c.Nummer))
            ' A search text with Enter filters its tree, with no element type chosen.
            TestSetup.Field(copyWindow, "TextBoxSearch").Text = "porenbeton"
            ' "porenbeton" matches "Porenbeton 24 cm", so the search ignores case. The rows are an
            ' empty first row, the single match, and _DummyNode_.
            TestSetup.Invoke(copyWindow, "TextBoxSearch_KeyUp", copyWindow, New KeyEventArgs(Keys.Enter))
            Assert.Equal({"", "1012.120 Porenbeton 24 cm", "_DummyNode_"}, TestSetup.Rows(copyTree))
            ' Closing only hides it while the catalogue is open; the catalogue closes it for good.
            copyWindow.Close()
            Assert.False(copyWindow.IsDisposed)
            form.Close()
            Assert.True(copyWindow.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub ImportsAndPriceChangesRunFromTheRibbon()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            ' The old catalogue replaces the current one once the question is answered with OK.
            Dim alt As New cBaseElkat_Elemente With {.ID = 1}
            alt.Laden()
            alt.HinweisText = Text.Encoding.Default.GetBytes("Mauerwerk zweischalig, gedämmt")
            alt.Speichern()
            ' A single message, the question, is answered with OK.
            Dim messages = TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonOldImport"), TestSetup.Answering(DialogResult.OK))
            Assert.Single(messages)
            Assert.Equal({"", "Katalog Version 3", "2012.100 Außenwand Ziegel", "_DummyNode_"}, TestSetup.Rows(tree))
            ' The notes of the old catalogue come as RTF through the window's text editor.
            Dim hinweis As String = TestSetup.Loaded().ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "2012.110").Hinweistext
            Assert.StartsWith("{\rtf", hinweis)
            ' RichTextBox parses the RTF back. TrimEnd removes a trailing line break from its
            ' text.
            Using rtf As New RichTextBox With {.Rtf = hinweis}
                Assert.Equal("Mauerwerk zweischalig, gedämmt", rtf.Text.TrimEnd())
            End Using

            ' The Sirados import replaces it again, and the window loads the new catalogue.
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonMDIImport"),
                                  Sub(dialog)
                                      ' The path ends in a line break, and the import is expected
                                      ' to find the file anyway.
                                      TestSetup.Control(Of TextBox)(dialog, "TextBoxPath").Text = EleKatDaten.EleKatDaten.MdiFile() & vbCrLf
                                      TestSetup.Control(Of ComboBox)(dialog, "ComboBoxName").Text = "Sirados Hochbau"
                                      TestSetup.Control(Of TextBox)(dialog, "TextBoxStamm").Text = "HOC"
                                      TestSetup.Control(Of Button)(dialog, "ButtonOk").PerformClick()
                                  End Sub)
            ' The test waits until the new catalogue's row is in the tree.
            TestSetup.WaitFor(Function() TestSetup.Rows(tree).Contains("1012.100 Innenwand Kalksandstein"))

            ' Prices of the whole catalogue up by ten percent.
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonPreise"),
                                  Sub(dialog)
                                      TestSetup.Control(Of RadioButton)(dialog, "radProzentual").Checked = True
                                      ' Percentage mode, 10. Setting DialogResult closes the modal
                                      ' dialog as OK. 63.8 implies a price of 58.0 before: 58.0 ×
                                      ' 1.10 = 63.8.
                                      TestSetup.Control(Of TextBox)(dialog, "txtPrzSatz").Text = "10"
                                      dialog.DialogResult = DialogResult.OK
                                  End Sub)
            Assert.Equal(63.8, TestSetup.Loaded().ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.110.10").Preis)

            ' By the price index from the base quarter 1/2023 (index 100) to 4/2024 (index 108).
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonPreise"),
                                  Sub(dialog)
                                      If TypeOf dialog Is FormKatalogpreise Then
                                          ' BeginInvoke defers these steps until the dialog runs,
                                          ' so the nested dialogs they open (base quarter, quarter
                                          ' list) reach this same handler.
                                          dialog.BeginInvoke(Sub()
                                                                 TestSetup.Invoke(dialog, "GrundBezugsdatumFestlegenToolStripMenuItem_Click", Nothing, EventArgs.Empty)
                                                                 TestSetup.Control(Of RadioButton)(dialog, "radPreisindex").Checked = True
                                                                 ' The quarter box is filled only through "...", from the index's quarters.
                                                                 TestSetup.Invoke(dialog, "btnBezugsdatum_Click", Nothing, EventArgs.Empty)
                                                                 ' OK, as its button sets it; a missing quarter keeps the dialog open, then it is cancelled.
                                                                 dialog.DialogResult = DialogResult.OK
                                                                 TestSetup.Invoke(dialog, "btnOk_Click", Nothing, EventArgs.Empty)
                                                                 If dialog.DialogResult = DialogResult.None Then dialog.DialogResult = DialogResult.Cancel
                                                             End Sub)
                                      ElseIf dialog.Text = "Preisindex" Then
                                          Dim quarters As ListBox = TestSetup.Control(Of ListBox)(dialog, "lstQuartale")
                                          ' "4/2024 " with a trailing space matches only entries
                                          ' for that quarter. If none is found, FindIndex gives
                                          ' -1, which leaves nothing selected.
                                          quarters.SelectedIndex = quarters.Items.Cast(Of String).ToList().FindIndex(Function(q) q.StartsWith("4/2024 "))
                                          dialog.DialogResult = DialogResult.OK
                                      ElseIf TypeOf dialog Is FormGrundBezug Then
                                          TestSetup.Control(Of TextBox)(dialog, "txtBezugsdatumGrund").Text = "1/2023"
                                          dialog.DialogResult = DialogResult.OK
                                      Else
                                          ' Any other window, such as a message, is confirmed with
                                          ' OK.
                                          dialog.DialogResult = DialogResult.OK
                                      End If
                                  End Sub)
        End Using
        ' Read after the window has closed: 63.8 × 108 / 100 = 68.904, stored as 68.9.
        Assert.Equal(68.9, TestSetup.Loaded().ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.110.10").Preis)
    End Sub

    <Fact>
    Public Sub OptionsLayoutAndInfo()
        Using form As FormElementKatalog = TestSetup.Open()
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonEinstellungen"),
                                  Sub(dialog)
                                      ' A deep copy and shallow drag and drop are chosen, then
                                      ' checked after the reopen below.
                                      TestSetup.Control(Of RadioButton)(dialog, "RadioButtonCopyDeep").Checked = True
                                      TestSetup.Control(Of RadioButton)(dialog, "RadioButtonDragDropShallow").Checked = True
                                      TestSetup.Control(Of Button)(dialog, "ButtonOk").PerformClick()
                                  End Sub)
            Dim layout As Form = Nothing
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonFlexHierarchie"),
                                  Sub(dialog)
                                      layout = dialog
                                      ' Only the layout dialog's type is checked, so it is closed
                                      ' at once.
                                      dialog.Close()
                                  End Sub)
            Assert.Equal("frmConfigDlg", layout.GetType().Name)
            ' The info box reads the file version of the program that runs; in the test host the
            ' version information comes from the catalogue's own assembly.
            Dim program As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "torviNex.exe")
            ' Copied only if the file is not already in the output folder; later runs reuse it.
            If Not IO.File.Exists(program) Then IO.File.Copy(GetType(FormElementKatalog).Assembly.Location, program)
            Dim info = TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonInfoElekat"), TestSetup.Answering(DialogResult.OK))
            Assert.StartsWith("QUALEVIA Elementkatalog", info.Single())
            form.Close()
        End Using
        ' The options are kept for the next start.
        Using form As FormElementKatalog = TestSetup.Open()
            ' _Settings is read by reflection from the reopened window. Both chosen modes must
            ' have survived the close.
            Dim settings As ClassSettings = CType(TestSetup.Field(form, "_Settings"), ClassSettings)
            Assert.Equal(ClassSettings.CopyModes.Deep, settings.CopyMode)
            Assert.Equal(ClassSettings.CopyModes.Shallow, settings.DragDropMode)
        End Using
    End Sub

    <Fact>
    Public Sub TheCacheWrittenOnCloseIsReadOnTheNextStart()
        Using form As FormElementKatalog = TestSetup.Open()
            ' Closing the window writes the cache, which LoadElementeCache must then return.
            form.Close()
        End Using
        Assert.NotNull(ClassElementeDBAccess.LoadElementeCache())
        ' A change in the database that is not newer than the cache does not show: the cache is read.
        Dim database As String = New cBaseElementKatalog_Elemente().FullDatabaseName
        Dim vid As Integer
        ' The row is changed over a connection from BPDBEngine, outside the window. vid is not
        ' used by the test.
        Dim connection As OleDbStandIn.OleDbConnection = Qualevia.Allgemein.DB.BPDBEngine.getConnection(database, vid)
        connection.Open()
        Using command As New OleDbStandIn.OleDbCommand("UPDATE ElementKatalog_Elemente SET Kurztext = ? WHERE Nummer = ?", connection)
            ' The parameters are positional, so the first ? gets the text and the second the
            ' number, in the order AddWithValue adds them.
            command.Parameters.AddWithValue("?", "Nur in der Datenbank")
            command.Parameters.AddWithValue("?", "1012.100")
            command.ExecuteNonQuery()
        End Using
        connection.Close()
        Using form As FormElementKatalog = TestSetup.Open()
            ' The old text still shows, so the window was filled from the cache and not from the
            ' changed table.
            Assert.Contains("1012.100 Innenwand Kalksandstein", TestSetup.Rows(TestSetup.Tree(form)))
        End Using
    End Sub
End Class
