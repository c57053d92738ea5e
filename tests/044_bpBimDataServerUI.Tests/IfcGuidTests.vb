Imports bp_BimDataServerUI.IfcGuid
Imports Xunit

Public Class IfcGuidTests
    <Fact>
    Public Sub DecodesTheCompressedIfcGuid()
        ' Twenty-two zeros decode to the empty GUID. A final "1" decodes to the value 1 in the
        ' lowest six bits.
        Assert.Equal(Guid.Empty, IfcGuid.FromIfcGUID("0000000000000000000000"))
        Assert.Equal(New Guid("00000000-0000-0000-0000-000000000001"), IfcGuid.FromIfcGUID("0000000000000000000001"))
        ' The first character carries the top two bits, each further one six.
        Assert.Equal(New Guid("40000000-0000-0000-0000-000000000000"), IfcGuid.FromIfcGUID("1000000000000000000000"))
        ' Here the last character stands for 0x3f, all six low bits set.
        Assert.Equal(New Guid("00000000-0000-0000-0000-00000000003f"), IfcGuid.FromIfcGUID("000000000000000000000$"))
        ' 2 + 21 × 6 = 128 bits. "3" sets both top bits, and every "$" sets six, giving all ones.
        Assert.Equal(New Guid("ffffffff-ffff-ffff-ffff-ffffffffffff"), IfcGuid.FromIfcGUID("3$$$$$$$$$$$$$$$$$$$$$"))
    End Sub

    <Theory>
    <InlineData("000000000000000000000")>
    <InlineData("4000000000000000000000")>
    <InlineData("00000000000000000000-0")>
    Public Sub RejectsWhatIsNoIfcGuid(text As String)
        ' Each case throws: 21 characters is too short, a leading "4" needs more than two bits,
        ' and "-" is not in the IFC GUID alphabet.
        Assert.Throws(Of FormatException)(Function() IfcGuid.FromIfcGUID(text))
    End Sub
End Class
