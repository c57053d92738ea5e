Imports System.IO
Imports System.Windows.Forms
Imports Qualevia.AldeTra.DBD
Imports Xunit

Public Class BauZTests
    ''' <summary>
    ''' A stored catalogue GUID that, as the first test checks, selects the STLB-BauZ 2023-04
    ''' catalogue.
    ''' </summary>
    Private Const Guid2023 As String = "{6F1C2A10-0000-4000-8000-000000002023}"

    ' The catalogue stand-in reads dbdui.redirect.xml beside it on every call; each test writes its own.
    Private Shared Sub Catalogue(Optional change As Func(Of String, String) = Nothing)
        ' catalogue.xml is read afresh on each call, so every change is applied to the unchanged
        ' file and never to an earlier test's edit.
        Dim text = File.ReadAllText("catalogue.xml")
        File.WriteAllText("dbdui.redirect.xml", If(change Is Nothing, text, change(text)))
    End Sub

    Private Shared Function Chosen(Optional guid As String = Nothing) As XMLBauZ
        Dim bauZ As New XMLBauZ
        ' PropBauZ_GUID is set only when a GUID is passed; otherwise the choice is left to the
        ' catalogue list or its dialog.
        If guid IsNot Nothing Then bauZ.PropBauZ_GUID = guid
        ' The helper fails the test at once if no catalogue is chosen, so callers always get an
        ' XMLBauZ with a current catalogue.
        Assert.True(bauZ.ChooseDBDBauZKatalog())
        Return bauZ
    End Function

    Private Shared Sub AnswerMessage()
        ' Registers, through WhenOpen, that a window named MessageBoxForm is closed when it opens;
        ' callers register it before the step that shows the message, so that step does not wait
        ' for a user.
        WebPage.Page.WhenOpen("MessageBoxForm", Sub(box) box.Close())
    End Sub

    <Fact>
    Public Sub ChoosesAmongSeveralOneOrNoCatalogue()
        Catalogue()
        ' The window of the program that asks takes clicks again after the dialog.
        Using caller As New Form With {.Text = "Aufrufer"}
            caller.Show()
            ' With several BauZ catalogues the choice dialog opens; OK takes its selected entry,
            ' which must be 2024-04.
            WebPage.Page.WhenOpen("frmKatalogWahl", Sub(form) WebPage.Page.Click(form, "ButtonOk"))
            Assert.Equal("STLB-BauZ 2024-04", Chosen().PropKatalogAktuell.KatName)
            ' A stored catalogue GUID picks that catalogue without asking.
            Assert.Equal("STLB-BauZ 2023-04", Chosen(Guid2023).PropKatalogAktuell.KatName)
            ' Cancel in the same dialog makes ChooseDBDBauZKatalog return False.
            WebPage.Page.WhenOpen("frmKatalogWahl", Sub(form) WebPage.Page.Click(form, "ButtonAbbruch"))
            Assert.False(New XMLBauZ().ChooseDBDBauZKatalog())
            Assert.True(caller.Enabled)
        End Using
        ' Retyping the 2023-04 entry as BT leaves 2024-04 as the only BauZ catalogue, and it is
        ' the one chosen.
        Catalogue(Function(text) text.Replace("Type=""BauZ"" Caption=""STLB-BauZ 2023-04""", "Type=""BT"" Caption=""alt"""))
        Assert.Equal("STLB-BauZ 2024-04", Chosen().PropKatalogAktuell.KatName)
        ' Retyping every BauZ entry leaves no catalogue to choose, so the call returns False.
        Catalogue(Function(text) text.Replace("Type=""BauZ""", "Type=""BT"""))
        Assert.False(New XMLBauZ().ChooseDBDBauZKatalog())
    End Sub

    <Fact>
    Public Sub NewAndEditedFrameworkContract()
        Catalogue()
        Dim bauZ = Chosen(Guid2023)
        Assert.True(bauZ.RahmenVertragNeu("RV-1", "Rohbau"))
        Dim contract = bauZ.PropRahmenVertrag
        ' The new contract's DBD string names 2024-04, not the chosen 2023-04: it is the string
        ' the catalogue answers with.
        Assert.Equal({"RV-1", "Rohbau", "BauZ;2024-04;LB 012,013"}, {contract.RahmenLVNr, contract.RahmenLVName, contract.RahmenLVDBDStr})
        ' LBs holds one "number|name" string for each LB in the DBD string; here these are 012 and
        ' 013.
        Assert.Equal({"012|Mauerarbeiten", "013|Betonarbeiten"}, contract.LBs.Cast(Of String)().ToArray())
        ' The edit keeps the number RV-1 and replaces both the name and the DBD string.
        Assert.True(bauZ.RahmenVertragEdit("RV-1", "Rohbau Nord", "BauZ;2023-04;LB 013"))
        Assert.Equal("Rohbau Nord", bauZ.PropRahmenVertrag.RahmenLVName)
        Assert.Equal("BauZ;2023-04;LB 013", bauZ.PropRahmenVertrag.RahmenLVDBDStr)
        ' A company name with an ampersand reaches the catalogue as it is.
        Assert.True(bauZ.RahmenVertragNeu("RV-2", "Müller & Söhne"))
        Assert.Equal("Müller & Söhne", bauZ.PropRahmenVertrag.RahmenLVName)
    End Sub

    <Fact>
    Public Sub NewAndEditedPositions()
        Catalogue()
        Dim bauZ = Chosen(Guid2023)
        Assert.True(bauZ.RahmenLVPositionenNeu("RV-1", "Rohbau", "BauZ;2024-04;LB 012,013"))
        ' After a new position list, STLNR holds the single number 012.100.001.
        Assert.Equal("012.100.001", bauZ.PropPosList.STLNR)
        Assert.True(bauZ.RahmenLVPositionEdit("RV-1", "Rohbau", "BauZ;2024-04;LB 012,013", "013.200.004;012.100.001"))
        ' After the edit, STLNR holds the numbers joined by ";" in the order they were passed.
        Assert.Equal("013.200.004;012.100.001", bauZ.PropPosList.STLNR)
        Assert.Contains("Bodenplatte", bauZ.PropPosList.GAEBXml)
    End Sub

    <Fact>
    Public Sub RefusalsAndAbortsEndTheCallWithFalse()
        Catalogue()
        ' Without a chosen catalogue nothing is sent.
        AnswerMessage()
        ' The message shown here is closed by the handler that AnswerMessage registered just
        ' before.
        Assert.False(New XMLBauZ().RahmenVertragNeu("RV-1", "Rohbau"))
        Dim bauZ = Chosen(Guid2023)
        ' The catalogue does not know the number: its message is shown.
        AnswerMessage()
        Assert.False(bauZ.RahmenLVPositionEdit("RV-1", "Rohbau", "x", "999.999.999"))
        ' A refused edit leaves the position list empty.
        Assert.Equal(0, bauZ.PropPosList.Count)
        ' The user leaves the catalogue's editor with Cancel.
        Catalogue(Function(text) text.Replace("UserAbort=""No""", "UserAbort=""Yes"""))
        ' With UserAbort="Yes" in the answer, the call returns False and no contract number is
        ' taken over.
        Assert.False(bauZ.RahmenVertragNeu("RV-2", "Ausbau"))
        Assert.Equal("", bauZ.PropRahmenVertrag.RahmenLVNr)
    End Sub
End Class
