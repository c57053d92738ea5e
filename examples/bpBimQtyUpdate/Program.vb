Imports System.IO
Imports bp_AvaBimSrv
Imports bp_BimDataServer
Imports Qualevia.AldeTra.Kostenplanung.BPNetKPL
Imports Qualevia.Allgemein.Base
Imports Qualevia.Allgemein.DB

' Example host of 050_bpBimQtyUpdate. It does the BIM server's part: its stand-in holds project 4711
' evaluated from Haus.ifc, whose north wall is 6 m long by now. And the AVA program's part: LV 1 of the
' project (4711__1.BP3LV in the LV folder, PROJEKT.BP3DB with the constant HOEHE = 3) has one item
' whose first quantity line took the wall's area when it was 5 m long, and whose second line
' multiplies that line (#A1) by @HOEHE. It refreshes the LV's BIM quantities and prints the lines and
' the item's total.
' Usage: bpBimQtyUpdate.Example.exe
Module Program
    Function Main() As Integer
        Dim wall As New SrvTopologyData(1, "1.1", "Wand Nord") With {.CadLink = New SrvCadLinkGuid With {.Drawing = "Haus.ifc", .GUID = New Guid("3f2a1c4e-5b6d-4e7f-8a9b-0c1d2e3f4a5b")}}
        wall.AddVariable("IFCGUID", 0, "", "0$AXnEMsrEVugR31qkFqfR")
        wall.AddVariable("L", 6, "m", "")
        wall.AddVariable("H", 2.5, "m", "")
        wall.AddVariable("Fläche", 15, "m²", "L*H=")
        Dim model As New SrvModel With {.CadInterface = TCadInterface.Ifc}
        model.Topologies.Add(wall)
        SrvStore.Models("Haus.ifc") = model
        SrvStore.Projects.Add(New SrvProjectData("4711", "Haus", ""))
        Call New BBModelEvaluationClass().Evaluate("4711", "Haus.ifc")

        Dim projekt As String = WinPfad("PROJEKT", False) & "PROJEKT.BP3DB"
        If Not File.Exists(projekt) Then
            File.WriteAllBytes(projekt, {})
            BPDBEngine.SetUpNonSELECT(projekt, "CREATE TABLE Projekt (ID LONG, ProNr TEXT(20))")
            BPDBEngine.SetUpNonSELECT(projekt, "CREATE TABLE TabKons (ProjektId LONG, Konstante TEXT(50), KonstWert DOUBLE)")
            BPDBEngine.SetUpNonSELECT(projekt, "INSERT INTO Projekt (ID, ProNr) VALUES (1, '4711')")
            BPDBEngine.SetUpNonSELECT(projekt, "INSERT INTO TabKons (ProjektId, Konstante, KonstWert) VALUES (1, 'HOEHE', 3)")
        End If
        Dim lv As String = WinPfad("LV", False) & "4711__1.BP3LV"
        File.WriteAllBytes(lv, {})
        Dim item As New cBaseLV With {.FullDatabaseName = lv, .PosKZ = "N", .PosNrForm = "01.0010", .LfdNr = 1}
        item.Speichern()
        Call New cBaseTabMasHead With {.FullDatabaseName = lv, .KennVon = "LV", .IdVon = item.ID, .Faktor = 1, .Rundung = "3"}.Speichern()
        Call New cBaseTabMassen With {.FullDatabaseName = lv, .KennVon = "LV", .IdVon = item.ID, .MasZl = 1, .MasAdr = "1", .RechenText = "5*2.5", .ZlSum = 12.5,
            .CadInfo = "<P3>1</P3><QTY>12.5</QTY><VARNAME>Fläche</VARNAME><VARFORMULA>L*H=</VARFORMULA><VALFORMULA>5*2.5=</VALFORMULA><CADELEMKEY>0$AXnEMsrEVugR31qkFqfR</CADELEMKEY>"}.Speichern()
        Call New cBaseTabMassen With {.FullDatabaseName = lv, .KennVon = "LV", .IdVon = item.ID, .MasZl = 2, .MasAdr = "2", .RechenText = "#A1*@HOEHE", .ZlSum = 37.5}.Speichern()

        Using updater As New bp_BimQtyUpdate.clsBimQtyUpdater With {.PrjNr = "4711", .LvNr = "1", .RefKind = "LV", .RefIds = ""}
            Console.WriteLine("changed: " & updater.ActualBimQty())
        End Using
        For Each line In BPDBEngine.SetUpSELECT(lv, "SELECT MasZl, RechenText, ZlSum FROM TabMassen ORDER BY MasZl")
            Console.WriteLine(line("MASZL") & ": " & line("RECHENTEXT") & " = " & line("ZLSUM"))
        Next
        Console.WriteLine("total: " & BPDBEngine.SetUpSELECT(lv, "SELECT MasSumme FROM TabMasHead")(0)("MASSUMME"))
        Return 0
    End Function
End Module
