Imports bpEleKatBase.bpEleKat
Imports C1.Win.C1FlexGrid
Imports torviNex
Imports Xunit

''' <summary>
''' Editing the structure in the catalogue window: new items, numbers and texts, copy, cut, paste
''' and delete, the position status; what is edited is there on the next start.
''' </summary>
Public Class BearbeitenTests

    Public Sub New()
        TestSetup.SiradosCatalogue()
    End Sub

    Private Sub ShowDetails(form As FormElementKatalog, nummer As String)
        Dim tree As EleTreeGrid = TestSetup.Tree(form)
        TestSetup.SelectRow(tree, TestSetup.RowOf(tree, nummer))
        TestSetup.Invoke(form, "BechFlexTree_DoubleClick", tree, EventArgs.Empty)
        TestSetup.Invoke(form, "BechFlexDetail_MouseClick", tree, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
    End Sub

    ''' <summary>
    ''' Types a value into a cell of the detail grid, as the editor leaves it.
    ''' </summary>
    Private Sub Edit(detail As EleDetailGrid, nummer As String, column As String, value As Object)
        Dim row As Integer = TestSetup.RowOf(detail, nummer)
        detail(row, detail.GetCol(column)) = value
        TestSetup.Invoke(detail, "EleDetailGrid_AfterEdit", detail, New RowColEventArgs(row, detail.GetCol(column)))
    End Sub

    <Fact>
    Public Sub NewItemsTextsAndStatusAreSavedForTheNextStart()
        Using form As FormElementKatalog = TestSetup.Open()
            ShowDetails(form, "1012.100")
            Dim detail As EleDetailGrid = TestSetup.Detail(form)

            ' A new fine element below the coarse one, through the dialog as the user fills it in.
            TestSetup.SelectRow(detail, 1)
            TestSetup.WithDialogs(Sub() TestSetup.Click(form, "ElementErfassenToolStripMenuItem"),
                                  Sub(dialog)
                                      Assert.Equal({"Feinelement"}, TestSetup.Control(Of ComboBox)(dialog, "ComboBoxElementtyp").Items.Cast(Of String))
                                      TestSetup.Control(Of TextBox)(dialog, "TextBoxNummer").Text = "1012.130"
                                      TestSetup.Control(Of TextBox)(dialog, "TextBoxKurztext").Text = "Gipswand"
                                      TestSetup.Control(Of Button)(dialog, "ButtonOk").PerformClick()
                                  End Sub)
            Assert.Contains("1012.130 Gipswand", TestSetup.Rows(detail))

            ' A number that is taken keeps the dialog open.
            Dim messages = TestSetup.WithDialogs(Sub() TestSetup.Click(form, "ElementErfassenToolStripMenuItem"),
                                  Sub(dialog)
                                      If TypeOf dialog Is FormNeuesElement Then
                                          TestSetup.Control(Of TextBox)(dialog, "TextBoxNummer").Text = "1012.110"
                                          ' Clicked after this answer, so that the message it shows is answered too.
                                          dialog.BeginInvoke(Sub()
                                                                 TestSetup.Control(Of Button)(dialog, "ButtonOk").PerformClick()
                                                                 If dialog.DialogResult = DialogResult.None Then dialog.DialogResult = DialogResult.Cancel
                                                             End Sub)
                                      Else
                                          dialog.DialogResult = DialogResult.OK
                                      End If
                                  End Sub)
            Assert.Single(messages)

            ' Number, text, factor and status of the placements in the detail grid.
            Edit(detail, "1012.130", "Nummer", "1012.135")
            Edit(detail, "1012.110", "Kurztext", "KS-Wand 17,5 cm")
            Edit(detail, "1012.120", "Faktor", 2.0)
            Assert.Equal(198.0, CDbl(detail(1, detail.GetCol("Preis"))))
            TestSetup.SelectRow(detail, TestSetup.RowOf(detail, "1012.110.10"))
            TestSetup.Click(form, "AlternativpositionToolStripMenuItem")
            Assert.Equal(0.0, CDbl(detail(TestSetup.RowOf(detail, "1012.110"), detail.GetCol("Preis"))))

            ' A new heading after the current position.
            TestSetup.Click(form, "ÜberschriftEinfügenToolStripMenuItem")

            ' A new group in the tree, under the catalogue heading that is selected.
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            TestSetup.SelectRow(tree, TestSetup.Rows(tree).IndexOf("Sirados Hochbau") + 1)
            TestSetup.Click(form, "NeueGruppeToolStripMenuItem")
        End Using

        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim grob As ClassInnerItem = kat.ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.100")
        Assert.Contains(kat.StartElement.Item.Children.First(Function(c) c.Kurztext = "Sirados Hochbau").Item.Children, Function(c) TypeOf c.Item Is ClassInnerGruppe)
        Assert.Equal({"1012.110", "1012.120", "1012.135"}, grob.Children.Where(Function(c) c.Item IsNot Nothing AndAlso TypeOf c.Item Is ClassInnerElement).Select(Function(c) c.Nummer).OrderBy(Function(n) n))
        Dim fein As ClassContainer = grob.Children.First(Function(c) c.Nummer = "1012.110")
        Assert.Equal("KS-Wand 17,5 cm", fein.Kurztext)
        Assert.Equal(ClassPosstatus.Alternativposition, fein.Item.Children.First(Function(c) c.Nummer = "1012.110.10").PosStatus)
        Assert.Equal(2.0, grob.Children.First(Function(c) c.Nummer = "1012.120").Faktor)
        Assert.Contains(fein.Item.Children, Function(c) TypeOf c.Item Is ClassInnerUeberschrift)
    End Sub

    <Fact>
    Public Sub CopyCutPasteAndDeleteInTheTreeAreSaved()
        Using form As FormElementKatalog = TestSetup.Open()
            Dim tree As EleTreeGrid = TestSetup.Tree(form)
            TestSetup.Invoke(form, "BechFlexTree_MouseClick", tree, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))
            TestSetup.SelectRow(tree, TestSetup.RowOf(tree, "1012.100"))
            TestSetup.Click(form, "RibbonButtonCopy")

            ' Paste links the same element under "Eigene"; paste as new makes a copy with a new number.
            TestSetup.SelectRow(tree, TestSetup.Rows(tree).IndexOf("Eigene") + 1)
            TestSetup.Click(form, "RibbonButtonPaste")
            TestSetup.SelectRow(tree, TestSetup.Rows(tree).IndexOf("Eigene") + 1)
            TestSetup.Click(form, "RibbonButtonPasteNew")
            Dim eigene As ClassInnerItem = TestSetup.Loaded().StartElement.Item.Children.First(Function(c) c.Kurztext = "Eigene").Item
            Assert.Equal({"1012.100", "1012.100C1"}, eigene.Children.Select(Function(c) c.Nummer).OrderBy(Function(n) n))

            ' Cut takes the original place away; delete asks first.
            TestSetup.SelectRow(tree, TestSetup.RowOf(tree, "1012.100"))
            TestSetup.Click(form, "RibbonButtonCut")
            TestSetup.SelectRow(tree, TestSetup.RowOf(tree, "1012.100C1"))
            Dim messages = TestSetup.WithDialogs(Sub() TestSetup.Click(form, "RibbonButtonDelete"), TestSetup.Answering(DialogResult.OK))
            Assert.Equal({"Wollen Sie die ausgewählten Elemente wirklich löschen?"}, messages)
        End Using

        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim sirados As ClassInnerItem = kat.StartElement.Item.Children.First(Function(c) c.Kurztext = "Sirados Hochbau").Item
        Assert.Empty(sirados.Children.Single().Item.Children)
        Assert.Equal({"1012.100"}, kat.StartElement.Item.Children.First(Function(c) c.Kurztext = "Eigene").Item.Children.Select(Function(c) c.Nummer))
    End Sub
    <Fact>
    Public Sub APositionDroppedAsACopyOnAnotherElementIsSaved()
        Using form As FormElementKatalog = TestSetup.Open()
            ShowDetails(form, "1012.100")
            Dim detail As EleDetailGrid = TestSetup.Detail(form)
            TestSetup.SelectRow(detail, TestSetup.RowOf(detail, "1012.110.10"))
            Dim dragged As Object = TestSetup.Invoke(detail, "GetElementsForCopy")

            ' Dropped with the mouse over another fine element: a copy, as the parents differ.
            Dim cell As Drawing.Rectangle = detail.GetCellRect(TestSetup.RowOf(detail, "1012.120"), detail.GetCol("Nummer"), True)
            Cursor.Position = detail.PointToScreen(New Drawing.Point(cell.X + 2, cell.Y + cell.Height \ 2))
            Application.DoEvents()
            TestSetup.Invoke(detail, "_flex_DragDrop", detail, New DragEventArgs(New DataObject(dragged), 0, Cursor.Position.X, Cursor.Position.Y, DragDropEffects.All, DragDropEffects.Copy))
            ' The copy keeps its number or gets a new one, as the drag mode of the options says.
            Assert.Contains(TestSetup.Rows(detail).Skip(TestSetup.RowOf(detail, "1012.120")), Function(r) r.EndsWith(" Kalksandsteinmauerwerk d=17,5 cm"))
        End Using

        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Assert.Contains("Kalksandsteinmauerwerk d=17,5 cm", kat.ElementCache.Cast(Of ClassInnerItem).First(Function(i) i.Nummer = "1012.120").Children.Select(Function(c) c.Kurztext))
    End Sub
End Class
