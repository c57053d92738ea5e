Imports bp_AvaBimSrv
Imports bp_BimDataServer
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL
Imports Xunit

''' <summary>
''' The BIM quantities of an LV refreshed from the BIM server (its stand-in), which holds project P1
''' evaluated from Haus.ifc: the north wall grew from 5 m to 6 m since the quantities were taken; the
''' east wall is no longer in the model.
''' </summary>
Public Class BimQtyUpdateTests
    Inherits LvTest

    Private Const WandNord As String = "0$AXnEMsrEVugR31qkFqfR", WandSued As String = "1ydcPvT2L0tfHBu7$1_Ghd", WandOst As String = "0FZwrRsSj6dw5bS8PtA9KE"

    Public Sub New()
        SrvStore.Projects.Clear()
        SrvStore.Models.Clear()
        Dim model As New SrvModel With {.CadInterface = TCadInterface.Ifc}
        model.Topologies.Add(Wall(1, "1.1", "3f2a1c4e-5b6d-4e7f-8a9b-0c1d2e3f4a5b", WandNord, 6))
        model.Topologies.Add(Wall(2, "1.2", "7c9e6679-7425-40de-944b-e07fc1f90ae7", WandSued, 4))
        SrvStore.Models("Haus.ifc") = model
        SrvStore.Projects.Add(New SrvProjectData("P1", "Haus", ""))
        Assert.Equal(0, New BBModelEvaluationClass().Evaluate("P1", "Haus.ifc"))
    End Sub

    Private Shared Function Wall(id As Integer, code As String, guid As String, ifcGuid As String, length As Double) As SrvTopologyData
        Dim topology As New SrvTopologyData(id, code, "Wand") With {.CadLink = New SrvCadLinkGuid With {.Drawing = "Haus.ifc", .GUID = New Guid(guid)}}
        topology.AddVariable("IFCGUID", 0, "", ifcGuid)
        topology.AddVariable("L", length, "m", "")
        topology.AddVariable("H", 2.5, "m", "")
        topology.AddVariable("Fläche", length * 2.5, "m²", "L*H=")
        Return topology
    End Function

    ''' <summary>The BIM data of a line, as the quantity was taken: the wall's area.</summary>
    Private Shared Function CadInfo(qty As String, valFormula As String, key As String) As String
        Return "<P3>1</P3><QTY>" & qty & "</QTY><VARNAME>Fläche</VARNAME><VARFORMULA>L*H=</VARFORMULA><VALFORMULA>" & valFormula & "</VALFORMULA><CADELEMKEY>" & key & "</CADELEMKEY>"
    End Function

    Private Function Item(lfdNr As Integer, posKz As String) As Integer
        Dim lv As New cBaseLV With {.FullDatabaseName = LvFile, .PosKZ = posKz, .PosNrForm = "01.00" & lfdNr & "0", .LfdNr = lfdNr}
        lv.Speichern()
        Return lv.ID
    End Function

    Private Function Stored(idVon As Integer, masZl As Integer) As String
        Dim row = Rows("SELECT RechenText, ZlSum, CadInfo FROM TabMassen WHERE IdVon = " & idVon & " AND MasZl = " & masZl)(0)
        Return row("RECHENTEXT") & "|" & CDbl(row("ZLSUM")) & "|" & If(InStr(row("CADINFO"), "<QTY>15</QTY>") > 0, "new", "old")
    End Function

    Private Function Total(idVon As Integer) As Double
        Return CDbl(Rows("SELECT MasSumme FROM TabMasHead WHERE IdVon = " & idVon)(0)("MASSUMME"))
    End Function

    <Fact>
    Public Sub TheBimQuantitiesOfAnLvFollowTheModelAndTheFormulasThatReferToThem()
        Dim walls = Item(1, "N"), missing = Item(2, "N"), header = Item(3, "H")
        Head(walls)
        Line(walls, 1, "5*2.5", 12.5, "1", cadInfo:=CadInfo("12.5", "5*2.5=", WandNord))
        Line(walls, 2, "4*2.5", 10, "2", cadInfo:=CadInfo("10", "4*2.5=", WandSued))
        Line(walls, 3, "3", 3, "3")
        Head(missing)
        Line(missing, 1, "2*2.5", 5, "4", cadInfo:=CadInfo("5", "2*2.5=", WandOst))
        Line(missing, 2, "#A1*@HOEHE", 37.5, "5")
        Head(header)
        Line(header, 1, "5*2.5", 12.5, "6", cadInfo:=CadInfo("12.5", "5*2.5=", WandNord))

        Using updater As New bp_BimQtyUpdate.clsBimQtyUpdater With {.PrjNr = "P1", .LvNr = LvNr, .RefKind = "LV", .RefIds = ""}
            Assert.True(updater.ActualBimQty())
        End Using

        ' The north wall's line takes the new area and its formula; the south wall's stays.
        Assert.Equal("6*2.5|15|new", Stored(walls, 1))
        Assert.Equal("4*2.5|10|old", Stored(walls, 2))
        Assert.Equal(28.0, Total(walls))
        ' The east wall is gone: 0; the line that refers to the north wall's address follows it.
        Assert.Equal("""Lokalität nicht vorhanden|0|old", Stored(missing, 1))
        Assert.Equal("#A1*@HOEHE|45|old", Stored(missing, 2))
        Assert.Equal(45.0, Total(missing))
        ' Header items are left out.
        Assert.Equal("5*2.5|12,5|old", Stored(header, 1))
    End Sub
End Class
