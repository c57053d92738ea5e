Imports System.IO
Imports bpEleKatBase
Imports bpEleKatBase.bpEleKat
Imports Xunit

''' <summary>
''' The catalogue model: building the tree, saving and loading it, its rules for inserting and
''' numbering, copies, and the XML with which elements are handed to other programs.
''' </summary>
Public Class KatalogTests

    ''' <summary>
    ''' Each test starts from the empty catalogue and cache templates, so nothing saved by one test
    ''' is seen by another.
    ''' </summary>
    Public Sub New()
        TestSetup.NewCatalogue()
    End Sub

    ''' <summary>
    ''' A heading holding an element with a position twice (factor 2) and an eventual one.
    ''' </summary>
    Private Function Sample(kat As ClassElementKatalog, ByRef element As ClassInnerElement) As ClassContainer
        ' The heading goes straight under the root container, so after a reload it is the root's
        ' only child.
        Dim head As ClassContainer = kat.AddNewUeberschriftToKatalog(kat.StartElement.Item, Nothing)
        head.Kurztext = "Eigener Katalog"
        ' With the type Katalog the heading accepts any item, including the GrobElement placed
        ' under it below.
        head.Typ = ClassElementTyp.Katalog
        element = New ClassInnerElement With {.Nummer = "E1", .Kurztext = "Innenwand", .Typ = ClassElementSubTyp.GrobElement, .Einheit = "m2"}
        ' AddNewObjectToKatalog returns the new ClassContainer that places the item. Sample hands
        ' back the element's container so that callers can reach the heading as its ParentItem.
        Dim container As ClassContainer = kat.AddNewObjectToKatalog(head.Item, Nothing, element)
        Dim normal As ClassContainer = kat.AddNewObjectToKatalog(element, Nothing, New ClassInnerPosition With {.Nummer = "P1", .Kurztext = "Mauerwerk", .Preis = 10.5})
        ' The factor belongs to the container, that is, to this placement of the position, not to
        ' the position item itself.
        normal.Faktor = 2
        ' The second argument is the sibling container that the new one follows, so P2 goes after
        ' P1. With Nothing, P1 becomes the first child.
        Dim eventual As ClassContainer = kat.AddNewObjectToKatalog(element, normal, New ClassInnerPosition With {.Nummer = "P2", .Kurztext = "Zulage", .Preis = 5})
        ' Worked price: P1 counts 10.5 × 2 = 21, and P2 adds nothing as an eventual position,
        ' giving the 21.0 asserted after the save.
        eventual.PosStatus = ClassPosstatus.Eventualposition
        Return container
    End Function

    <Fact>
    Public Sub AStructureThatIsSavedIsThereWhenTheCatalogueIsLoaded()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim element As ClassInnerElement = Nothing
        Sample(kat, element)
        ' The element costs its positions times their factors; an eventual position adds nothing.
        Assert.Equal(21.0, element.Preis)
        kat.SaveElementeToDB()

        Dim again As ClassElementKatalog = TestSetup.Loaded()
        ' The reload must rebuild the heading as the root's single child, otherwise Single throws.
        Dim head As ClassContainer = again.StartElement.Item.Children.Single()
        Assert.Equal("Eigener Katalog", head.Kurztext)
        Dim loaded As ClassContainer = TestSetup.Child(head.Item, "E1")
        Assert.IsType(Of ClassInnerElement)(loaded.Item)
        Assert.Equal({"P1", "P2"}, loaded.Children.Select(Function(c) c.Nummer))
        Assert.Equal(2.0, loaded.Children(0).Faktor)
        Assert.Equal(ClassPosstatus.Eventualposition, loaded.Children(1).PosStatus)
        Assert.Equal(21.0, loaded.Preis)
        ' The loaded catalogue registers each container by its GUID, so the lookup returns the
        ' very instance found in the tree.
        Assert.Same(loaded, again.GetContainer(loaded.GUID))
    End Sub

    <Fact>
    Public Sub AMoveOrAChangeOfAStoredItemIsSavedToo()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim element As ClassInnerElement = Nothing
        Sample(kat, element)
        kat.SaveElementeToDB()

        kat = TestSetup.Loaded()
        Dim loaded As ClassInnerItem = kat.GetElement(element.GUID)
        ' The children are reordered directly on the list, which turns P1, P2 into P2, P1.
        Dim second As ClassContainer = loaded.Children(1)
        loaded.Children.Remove(second)
        loaded.Children.Insert(0, second)
        ' Marking the element's child containers dirty lets the save below write the new order.
        kat.MarkElementChildrenContainerDirty(loaded)
        loaded.Kurztext = "Innenwand neu"
        kat.SaveElementeToDB()

        Dim again As ClassInnerItem = TestSetup.Loaded().GetElement(element.GUID)
        Assert.Equal("Innenwand neu", again.Kurztext)
        Assert.Equal({"P2", "P1"}, again.Children.Select(Function(c) c.Nummer))
    End Sub

    <Fact>
    Public Sub ItemsGoOnlyUnderItemsOfAHigherRank()
        Dim kat As New ClassElementKatalog
        Dim grob As New ClassInnerElement With {.Typ = ClassElementSubTyp.GrobElement}
        Dim fein As New ClassInnerElement With {.Typ = ClassElementSubTyp.FeinElement}
        Dim position As New ClassInnerPosition
        ' Ranks run GrobElement, then FeinElement, then position. An item is accepted only under a
        ' higher rank, so the same rank, a lower parent or a Nothing item are all refused.
        Assert.True(kat.IsInsertAllowed(fein, grob))
        Assert.True(kat.IsInsertAllowed(position, fein))
        Assert.False(kat.IsInsertAllowed(grob, fein))
        Assert.False(kat.IsInsertAllowed(fein, fein))
        Assert.False(kat.IsInsertAllowed(fein, position))
        Assert.False(kat.IsInsertAllowed(Nothing, grob))
        ' A heading or group of the catalogue takes anything.
        Assert.True(kat.IsInsertAllowed(grob, New ClassInnerUeberschrift With {.Typ = ClassElementTyp.Katalog}))
        ' An insert that is not allowed adds nothing.
        Assert.Null(kat.AddNewObjectToKatalog(fein, Nothing, grob))
        Assert.Empty(fein.Children)
    End Sub

    <Fact>
    Public Sub ACopyGetsTheFirstFreeNumber()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim element As ClassInnerElement = Nothing
        Sample(kat, element)
        Assert.False(kat.IsNumberFree("E1"))
        Assert.True(kat.IsNumberFree("E2"))
        ' A copy number is the original number plus "C" and the first counter whose result is
        ' free. Here that is E1C1 while only E1 exists.
        Assert.Equal("E1C1", kat.GetNewNumberForCopy("E1"))
        kat.AddNewObjectToKatalog(kat.StartElement.Item, Nothing, New ClassInnerElement With {.Nummer = "E1C1"})
        ' Once E1C1 is taken, the counter moves on to 2.
        Assert.Equal("E1C2", kat.GetNewNumberForCopy("E1"))
    End Sub

    <Fact>
    Public Sub CopyCutPasteAndDeleteKeepTheTreeAndItsItems()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim element As ClassInnerElement = Nothing
        Dim container As ClassContainer = Sample(kat, element)
        Dim head As ClassInnerItem = container.ParentItem

        ' A shallow copy is a new element over the same positions; a deep copy copies them too.
        Dim shallow As ClassInnerItem = CType(element.Clone(), ClassInnerItem)
        ' The clone needs its own number before it is inserted, because E1 is already in use.
        shallow.Nummer = kat.GetNewNumberForCopy(element.Nummer)
        Dim shallowContainer As ClassContainer = kat.AddNewObjectToKatalog(head, container, shallow)
        Assert.NotEqual(element.GUID, shallow.GUID)
        ' The shallow copy's children point at the same position items as the original.
        Assert.Same(element.Children(0).Item, shallow.Children(0).Item)
        ' The shared position now has two containers: one under E1 and one under its shallow copy.
        Assert.Equal(2, element.Children(0).Item.Containers.Count)
        Dim deep As ClassInnerItem = CType(element.DeepClone(), ClassInnerItem)
        ' GetNewNumberDeep numbers the deep copy. It becomes E1C2 because the shallow copy already
        ' holds E1C1.
        kat.GetNewNumberDeep(deep)
        kat.AddNewObjectToKatalog(head, shallowContainer, deep)
        ' Each copy was inserted after the one before it, so the head's children are E1, E1C1 and
        ' E1C2. Index 2 is therefore the deep copy, whose subtree is added to the cache here.
        kat.AddElementToCacheDeep(head.Children(2))
        Assert.Equal("E1C2", deep.Nummer)
        Assert.NotSame(element.Children(0).Item, deep.Children(0).Item)
        ' The deep copy's positions keep their factor and status, so its price stays 10.5 × 2 =
        ' 21.
        Assert.Equal(21.0, deep.Preis)
        kat.SaveElementeToDB()

        ' Cut: the original placement goes; the copies keep the shared position.
        kat.RemoveElement(container)
        ' Only the removed container is written, and after the reload the two copies are all that
        ' remain under the heading.
        kat.SaveElementToDB(container)
        Dim again As ClassElementKatalog = TestSetup.Loaded()
        Dim loadedHead As ClassInnerItem = again.StartElement.Item.Children.Single().Item
        Assert.Equal({"E1C1", "E1C2"}, loadedHead.Children.Select(Function(c) c.Nummer))
        Assert.Equal({"P1", "P2"}, TestSetup.Child(loadedHead, "E1C1").Children.Select(Function(c) c.Nummer))
        Assert.Equal(21.0, TestSetup.Child(loadedHead, "E1C2").Preis)
    End Sub

    ''' <summary>
    ''' After an import, an element without positions gets a placeholder position, which goes again
    ''' once the element has a position of its own.
    ''' </summary>
    <Fact>
    Public Sub AnEmptyElementHoldsAPlaceholderUntilItHasAPosition()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim element As ClassInnerElement = Nothing
        Dim head As ClassInnerItem = Sample(kat, element).ParentItem
        Dim empty As New ClassInnerElement With {.Nummer = "E2", .Kurztext = "Decke", .Typ = ClassElementSubTyp.GrobElement}
        kat.AddNewObjectToKatalog(head, Nothing, empty)
        ' FixEmptyElements gives each element under the heading that has no positions a
        ' placeholder numbered with the element's number plus "_POS". An element that already has
        ' positions is left as it is.
        kat.FixEmptyElements(head)
        Assert.Equal({"E2_POS"}, empty.Children.Select(Function(c) c.Nummer))
        Assert.Equal({"P1", "P2"}, element.Children.Select(Function(c) c.Nummer))

        kat.AddNewObjectToKatalog(empty, Nothing, New ClassInnerPosition With {.Nummer = "P3", .Kurztext = "Filigrandecke"})
        ' A second pass drops the placeholder, because E2 now has P3.
        kat.FixEmptyElements(head)
        Assert.Equal({"P3"}, empty.Children.Select(Function(c) c.Nummer))
    End Sub

    <Fact>
    Public Sub ElementsHandedOnAsXmlComeBackWithTheirTree()
        Dim kat As ClassElementKatalog = TestSetup.Loaded()
        Dim element As ClassInnerElement = Nothing
        Sample(kat, element)
        ' Only the element is passed, yet its positions and their factors travel with it in the
        ' XML.
        Dim xml As String = kat.SerializeElementsToXML(New List(Of ClassInnerItem) From {element})

        ' A fresh, unloaded catalogue receives the XML, and the element lands under its root.
        Dim received As New ClassElementKatalog
        received.DeserializeElementeFromXml(xml)
        Dim item As ClassInnerItem = received.StartElement.Item.Children.Single().Item
        Assert.Equal("Innenwand", item.Kurztext)
        Assert.Equal(ClassElementSubTyp.GrobElement, item.Typ)
        Assert.Equal({"P1", "P2"}, item.Children.Select(Function(c) c.Nummer))
        Assert.Equal(2.0, item.Children(0).Faktor)
        Assert.Equal(21.0, item.Preis)
        ' The GUID survives the round trip, so the element stays the same item in the receiving
        ' program.
        Assert.Equal(element.GUID, item.GUID)
    End Sub
End Class
