Imports System.IO
Imports System.Xml.Linq
Imports Xunit

Public Class ConvertTests
    ''' <summary>
    ''' Every element of the converter's output is in this namespace, so each lookup below prefixes
    ''' its name with Ns.
    ''' </summary>
    Private Shared ReadOnly Ns As XNamespace = "http://www.gaeb.de/GAEB_DA_XML/DA31/3.2"

    ' A DA11 line: row in columns 1-160, ordinal number 161-173, explanation 174-319, splits from 323 (20 each).
    Private Shared Function Line(row As String, oz As String, Optional expl As String = "", Optional s1 As String = "", Optional s2 As String = "", Optional s3 As String = "") As String
        ' After 160+13+146 = 319 characters, three blanks fill columns 320-322, so s1 starts at
        ' 323, s2 at 343 and s3 at 363. The last split is not padded.
        Return row.PadRight(160) & oz.PadRight(13) & expl.PadRight(146) & "   " & s1.PadRight(20) & s2.PadRight(20) & s3
    End Function

    ' The header: the ordinal number mask in columns 161-173, the split flags in 320-322.
    Private Shared Function Header(mask As String, flags As String) As String
        ' "101" in columns 320-322 flags splits 1 and 3, which is why only catalogues SPLIT1 and
        ' SPLIT3 are expected and the OG split of the second line is not assigned.
        Return "Aufmass".PadRight(160) & mask.PadRight(13) & Space(146) & flags
    End Function

    Private Shared Function Convert(ByRef result As XElement, ParamArray lines As String()) As Boolean
        Dim dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim input = Path.Combine(dir, "in.d11"), output = Path.Combine(dir, "out.X31")
        ' Written in code page 1252, so umlauts reach the converter as single ANSI bytes.
        File.WriteAllLines(input, lines, Text.Encoding.GetEncoding(1252))
        Dim ok = New bp_X31Converter.ReadDA11().Convert(input, output)
        ' The output is parsed only on success. Otherwise result is left as it was, which lets the
        ' failing test pass Nothing.
        If ok Then result = XElement.Load(output)
        Return ok
    End Function

    <Fact>
    Public Sub ConvertsLinesIntoCategoriesItemsAndTakeoffs()
        Dim x As XElement = Nothing
        ' Mask "1122PPPPI" gives two levels of two digits, four item digits and one index digit,
        ' hence the breakdowns BoQLevel2, BoQLevel2, Item4, Index1. The blank line among the lines
        ' must not stop the conversion.
        Assert.True(Convert(x, Header("1122PPPPI", "101"),
                            Line("0001 Wand 12,50*2,80", "01020010", "", "EG", "K300", "frei"),
                            Line("0002 Wand 8,00*2,80", "01020010", "", "OG"),
                            "",
                            Line("0003 Stahl d=12", "010200201", "Biegeliste 4"),
                            Line("0004 Decke", "02010010")))
        Assert.Equal({"BoQLevel2", "BoQLevel2", "Item4", "Index1"},
                     x.Descendants(Ns + "BoQBkdn").Select(Function(b) b.Element(Ns + "Type").Value & b.Element(Ns + "Length").Value))
        Assert.Equal({"SPLIT1", "SPLIT3"}, x.Descendants(Ns + "Ctlg").Select(Function(c) c.Element(Ns + "CtlgID").Value))
        ' Chapters 01 > 02 and 02 > 01; the two lines of item 0010 share one item.
        Dim items = x.Descendants(Ns + "Item").ToList()
        ' Rebuilds each item's number from its category RNoParts (outermost first), its own
        ' RNoPart and RNoIndex. For example, "010200201" splits into 01, 02, 0020, 1. Items
        ' without an index end in "." because CStr of a missing attribute gives "".
        Assert.Equal({"01.02.0010.", "01.02.0020.1", "02.01.0010."},
                     items.Select(Function(i) String.Join(".", i.Ancestors(Ns + "BoQCtgy").Reverse().Select(Function(c) c.Attribute("RNoPart").Value)) &
                                              "." & i.Attribute("RNoPart").Value & "." & CStr(i.Attribute("RNoIndex"))))
        ' Both lines numbered 01020010 become takeoff rows of the same item, with their row text
        ' kept unchanged.
        Assert.Equal({"0001 Wand 12,50*2,80", "0002 Wand 8,00*2,80"}, items(0).Descendants(Ns + "QTakeoff").Select(Function(q) q.Attribute("Row").Value))
        ' Only the flagged splits are assigned.
        Assert.Equal({"SPLIT1=EG", "SPLIT3=frei"}, items(0).Descendants(Ns + "CtlgAssign").Take(2).Select(Function(c) c.Element(Ns + "CtlgID").Value & "=" & c.Element(Ns + "CtlgCode").Value))
        ' The explanation from columns 174-319 belongs to item 0020 index 1. It is matched by
        ' local name only, so its namespace does not matter here.
        Assert.Equal("Biegeliste 4", items(1).Descendants().Single(Function(e) e.Name.LocalName = "Explanation").Value)
    End Sub

    <Fact>
    Public Sub MaskWithoutLevelsPutsItemsInTheRootBody()
        Dim x As XElement = Nothing
        ' Blank level positions in the mask mean no categories, and the item number "  0042" is
        ' expected as "0042".
        Assert.True(Convert(x, Header("  PPPP", "000"), Line("1 Aushub", "  0042")))
        Assert.Empty(x.Descendants(Ns + "BoQCtgy"))
        Assert.Equal("0042", x.Descendants(Ns + "Item").Single().Attribute("RNoPart").Value)
    End Sub

    <Fact>
    Public Sub UmlautsAndDecimalCommasOfTheAnsiFileReachTheTakeoff()
        Dim x As XElement = Nothing
        ' The decimal comma in "0,88" and the umlauts must arrive as plain text, not as converted
        ' numbers or replaced characters.
        Assert.True(Convert(x, Header("  PPPP", "000"), Line("1 Türzarge 0,88*2", "  0042", "Maße lt. Plan")))
        Assert.Equal("1 Türzarge 0,88*2", x.Descendants(Ns + "QTakeoff").Single().Attribute("Row").Value)
        Assert.Equal("Maße lt. Plan", x.Descendants().Single(Function(e) e.Name.LocalName = "Explanation").Value)
    End Sub

    <Fact>
    Public Sub MalformedLineFailsTheConversion()
        ' A trailing line "kaputt" without the column layout must make Convert return False.
        Assert.False(Convert(Nothing, Header("11PPP", "000"), Line("1 Aushub", "01010"), "kaputt"))
    End Sub
End Class
