Imports System.IO
Imports Qualevia.AldeTra.Allgemein.BPKoGrpCrea

''' <summary>
''' Projects and estimates of a test of their own beside those of TestSetup, removed again when the
''' test ends: a project row in PROJEKT.BP3DB, and per estimate its BKBNet row and its items in the
''' project's estimate file BKB\&lt;ProNr&gt;.BP3KS. The installation's part that the jobs need
''' besides TestSetup's: the cost groups 310 and 320 below 300 and the cost group 400 in the
''' catalogue DIN06, E1 in the customer's own catalogue EIGEN1, the phases 1 to 3 of a cost planning, the catalogues AKS, LB, DIN81, DIN93 and DIN18 with a cost group each (DIN18 also 310), and JobSetup's template of a new estimate file in the Strukturen folder,
''' its table completed as the program's load does.
''' </summary>
Friend Module KplTestData

    Friend ReadOnly ProjektDB As String = PrepareInstallation()

    Private Function PrepareInstallation() As String
        ' TestSetup prepares the folders and the catalogues first, JobSetup the installation's templates.
        JobSetup.Strukturen()
        Dim template As String = WinPfad("STRUKTUREN") & "lbdistru32.bp3lb"
        ' The item class completes its table as the program's load does (a row with ID -1).
        Dim probe As New cKoBKBNetDetail With {.ID = -1}
        CType(probe, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = template
        probe.Laden_NoMsg()
        Dim din06 As New cKoKostenGrpHead With {.Name = "DIN06"}
        din06.Laden()
        For Each kg In {("310", "Baugrube", 2, "300"), ("320", "Gründung", 2, "300"), ("400", "Bauwerk - Technische Anlagen", 1, "")}
            Dim detail As New cKoKostenGrpDetail With {.HeadID = din06.ID, .DINNummer = kg.Item1, .Bezeichnung = kg.Item2, .Stufe = CShort(kg.Item3), .ParentDINNummer = kg.Item4}
            detail.Speichern()
        Next
        Dim eigen As New cKoKostenGrpHead With {.Name = "EIGEN1"}
        eigen.Laden()
        Dim own As New cKoKostenGrpDetail With {.HeadID = eigen.ID, .DINNummer = "E1", .Bezeichnung = "Außenanlagen", .Stufe = 1}
        own.Speichern()
        For Each phase In {(1, "Kostenrahmen"), (2, "Kostenschätzung"), (3, "Kostenberechnung")}
            Dim kplPhase As New cBaseKPLPhase With {.Phase = phase.Item1, .PhasenameKunde = phase.Item2, .PhasenameStandard = phase.Item2}
            kplPhase.Speichern()
        Next
        ' The other catalogues of the installation, with one cost group each.
        For Each head In {("AKS", "AKS", "1", "Allgemeine Kosten"), ("LB", "Leistungsbereiche", "002", "Erdarbeiten"), ("DIN81", "DIN 276:1981", "3", "Bauwerk"),
                          ("DIN93", "DIN 276:1993", "300", "Bauwerk - Baukonstruktionen"), ("DIN18", "DIN 276:2018", "300", "Bauwerk - Baukonstruktionen")}
            Dim catalogue As New cKoKostenGrpHead With {.Name = head.Item1, .Bezeichnung = head.Item2, .StrukTiefe = If(head.Item1 = "DIN18", 2, 1)}
            catalogue.Speichern()
            Dim kg As New cKoKostenGrpDetail With {.HeadID = catalogue.ID, .DINNummer = head.Item3, .Bezeichnung = head.Item4, .Stufe = 1}
            kg.Speichern()
        Next
        Dim din18 As New cKoKostenGrpHead With {.Name = "DIN18"}
        din18.Laden()
        Dim kg310 As New cKoKostenGrpDetail With {.HeadID = din18.ID, .DINNummer = "310", .Bezeichnung = "Baugrube / Erdbau", .Stufe = 2, .ParentDINNummer = "300"}
        kg310.Speichern()
        Return WinPfad("PROJEKT") & "PROJEKT.BP3DB"
    End Function

    ''' <summary>A project with its estimate file; Dispose deletes both and the project's estimates.</summary>
    Friend Class Projekt
        Implements IDisposable

        Friend ReadOnly ID As Integer
        Friend ReadOnly ProNr As String
        Friend ReadOnly KsFile As String

        Friend Sub New(id As Integer, proNr As String, Optional proBez As String = "Testprojekt", Optional strukturId As Integer = 0)
            Me.ID = id
            Me.ProNr = proNr
            KsFile = WinPfad("BKB") & proNr & ".BP3KS"
            TestSetup.Execute(ProjektDB, "INSERT INTO Projekt (ID, ProNr, ProBez, Projektstatus, StrukturId) VALUES (?, ?, ?, ?, ?)", id, proNr, proBez, True, strukturId)
            File.Copy(WinPfad("STRUKTUREN") & "lbdistru32.bp3lb", KsFile, True)
        End Sub

        ''' <summary>An estimate of the project with its root item, the project's row.</summary>
        Friend Function Schaetzung(id As Integer, nachLBoderDIN As String, bezeichnung As String, Optional bVergl As Integer = 0) As Schaetzung
            TestSetup.Execute(ProjektDB, "INSERT INTO BKBNet (ID, ProjektID, NachLBoderDIN, bVergl, LfdNr, Bezeichnung) VALUES (?, ?, ?, ?, ?, ?)", id, Me.ID, nachLBoderDIN, bVergl, id, bezeichnung)
            Dim result As New Schaetzung(id, KsFile)
            result.Root = result.Add(Nothing, "PRONR", ProNr, "Testprojekt")
            Return result
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            RemoveProject(ProNr)
        End Sub
    End Class

    ''' <summary>
    ''' A project with an estimate after DIN06: cost group 300 with 310 (a position of 40 m2 at 250,
    ''' of LB 002 and DIN 276:2018 310) and 320 (100000).
    ''' </summary>
    Friend Function StandardProject(id As Integer, proNr As String) As Projekt
        Dim projekt As New Projekt(id, proNr)
        Dim schaetzung = projekt.Schaetzung(id * 10 + 1, "DIN06", "Kostenschätzung")
        Dim kg300 = schaetzung.Add(schaetzung.Root, "DINNR", "300", "Bauwerk - Baukonstruktionen", gpSchaetz:=110000D)
        Dim kg310 = schaetzung.Add(kg300, "DINNR", "310", "Baugrube", gpSchaetz:=10000D)
        Dim position = schaetzung.Add(kg310, "FRENR", "1", "Aushub", "POSITION", 40, 250D, 10000D)
        position.LBNr = "002"
        position.DIN18Nr = "310"
        position.Speichern()
        ' The sums of 300 and 310 are those of their children.
        For Each kg In {kg300, kg310}
            kg.GPSchaetzErrechnet = True
            kg.Speichern()
        Next
        schaetzung.Add(kg300, "DINNR", "320", "Gründung", gpSchaetz:=100000D)
        Return projekt
    End Function

    ''' <summary>Deletes the project of that number, its estimates and its estimate file (a project that a job made).</summary>
    Friend Sub RemoveProject(proNr As String)
        TestSetup.Execute(ProjektDB, "DELETE FROM BKBNet WHERE ProjektID IN (SELECT ID FROM Projekt WHERE ProNr = ?)", proNr)
        TestSetup.Execute(ProjektDB, "DELETE FROM Projekt WHERE ProNr = ?", proNr)
        Dim ksFile As String = WinPfad("BKB") & proNr & ".BP3KS"
        If File.Exists(ksFile) Then File.Delete(ksFile)
    End Sub

    ''' <summary>The estimates of a project, by ID.</summary>
    Friend Function Estimates(projektID As Integer) As List(Of Hashtable)
        Return Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(ProjektDB, "SELECT * FROM BKBNet WHERE ProjektID = " & projektID & " ORDER BY ID")
    End Function

    ''' <summary>The reference quantity of the installation (DPOOL) of that short name, made once.</summary>
    Friend Sub Kenngroesse(kuerzel As String, bezeichnung As String)
        ' Its table class completes the table first.
        Call New Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseKoKenngroessen With {.ID = -1}.Laden_NoMsg()
        If New Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseKoKenngroessen With {.Kuerzel = kuerzel}.Exist() > 0 Then Exit Sub
        Call New Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseKoKenngroessen With {.Kuerzel = kuerzel, .Bezeichnung = bezeichnung, .Dimension = "m2"}.Speichern()
    End Sub

    ''' <summary>The items of an estimate, as the program saves them.</summary>
    Friend Class Schaetzung
        Friend ReadOnly ID As Integer
        Friend ReadOnly KsFile As String
        Friend Root As cKoBKBNetDetail
        Private ReadOnly children As New Dictionary(Of Integer, Integer)

        Friend Sub New(id As Integer, ksFile As String)
            Me.ID = id
            Me.KsFile = ksFile
        End Sub

        ''' <summary>
        ''' An item below parent: a cost group (DINNR), a free entry (FRENR), a position (FRENR of type
        ''' POSITION), a lot (LOSNR) or a building part (BAUNR), with its values.
        ''' </summary>
        Friend Function Add(parent As cKoBKBNetDetail, kennung As String, nr As String, bezeichnung As String,
                            Optional frenrTyp As String = Nothing, Optional menge As Double = 0, Optional ep As Decimal = 0,
                            Optional gpSchaetz As Decimal = 0, Optional gpBudget As Decimal = 0) As cKoBKBNetDetail
            ' Numbered in order within the parent.
            Dim parentID As Integer = If(parent Is Nothing, 0, parent.ID)
            children(parentID) = If(children.ContainsKey(parentID), children(parentID), 0) + 1
            Dim lfdNr As Integer = children(parentID)
            Dim detail As New cKoBKBNetDetail With {.KoID = ID, .Kennung = kennung, .FRENRTyp = frenrTyp, .Nr = nr, .Bezeichnung = bezeichnung,
                                                    .ParentID = parentID, .HierStufe = If(parent Is Nothing, 0, parent.HierStufe + 1),
                                                    .LfdNr = lfdNr, .Menge = menge, .EP = ep, .GPSchaetz = gpSchaetz, .GPBudget = gpBudget, .MWSt = 19, .EPFaktor = 1}
            If frenrTyp = "POSITION" Then detail.Dimension = "m2"
            CType(detail, Qualevia.AldeTra.Kostenplanung.BPNetKPL.cBaseBKBNetDetail).FullDatabaseName = KsFile
            detail.Speichern()
            Return detail
        End Function

        ''' <summary>The saved item of that ID, or Nothing.</summary>
        Friend Function Row(id As Integer) As Hashtable
            Return Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KsFile, "SELECT * FROM BKBNetDetail WHERE ID = " & id).FirstOrDefault()
        End Function

        ''' <summary>The saved items of the estimate.</summary>
        Friend Function Rows() As List(Of Hashtable)
            Return Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(KsFile, "SELECT * FROM BKBNetDetail WHERE KoID = " & ID & " ORDER BY ID")
        End Function

        ''' <summary>The saved item with that Nr, or Nothing.</summary>
        Friend Function RowOf(nr As String) As Hashtable
            Return Rows().FirstOrDefault(Function(h) CStr(h("NR")) = nr)
        End Function
    End Class
End Module
