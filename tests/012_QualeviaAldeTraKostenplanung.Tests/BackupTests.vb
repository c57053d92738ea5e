Imports System.IO
Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' Backup and restore from the Dienste menu: the backup programs (outside, their stand-ins copy the
''' files) get what the user chose in frmAuswahl, which opens on the current project or estimate.
''' </summary>
Public Class BackupTests

    ''' <summary>Confirms frmAuswahl on the row it opens on.</summary>
    Private Shared ReadOnly Bestaetigen As Action(Of frmAuswahl) = Sub(auswahl) Klick(auswahl, "TSBOk")

    ''' <summary>The backup folder that the backup program named in its message.</summary>
    Private Shared Function Sicherung(messages As List(Of String)) As String
        Dim meldung As String = messages.Single(Function(m) m.StartsWith("Gesichert nach: "))
        Return meldung.Substring("Gesichert nach: ".Length)
    End Function

    Private Shared Function Inhalt(sicherung As String) As String()
        Return File.ReadAllLines(Path.Combine(sicherung, "Sicherung.txt")).Where(Function(l) l.StartsWith("Datei=")).ToArray()
    End Function

    ''' <summary>
    ''' The estimates of a project are backed up (their file with the project file) and, after the
    ''' file is lost, restored; the tree then shows the project again.
    ''' </summary>
    <Fact>
    Public Sub EstimatesAreBackedUpAndRestored()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(810, "S-81", 8100)
        Position(kg, "0010", "Fenster", 6, 700D)
        Dim messages = MitSchaetzung(810, 8100, Sub(form, grid) MitDialog(Bestaetigen, Sub() Klick(form, "mnuSichernKostenschaetzung")))
        Dim ordner As String = Sicherung(messages)
        Assert.Equal({"Datei=BKB|S-81.BP3KS", "Datei=PROJEKT|PROJEKT.BP3DB"}, Inhalt(ordner))

        File.Delete(kg.FullDatabaseName)
        Dim gewaehlt As String = ""
        TestSetup.ShowMainWindow(
            Sub(form)
                MitDatei(Path.Combine(ordner, "Sicherung.txt"), Sub() Klick(form, "mnuZuruecksichernKostenschaetzung"))
                gewaehlt = TestSetup.Find(Of TreeView)(form, "tvProjekte").SelectedNode.Name
            End Sub)
        Assert.Equal("P810", gewaehlt)
        Assert.Single(Lies(kg.FullDatabaseName, "SELECT ID FROM BKBNetDetail WHERE Bezeichnung = 'Fenster'"))
    End Sub

    ''' <summary>
    ''' A partial backup of chosen estimates, and its restore, which brings back the estimate of a
    ''' project that is gone with its rows in the project file.
    ''' </summary>
    <Fact>
    Public Sub PartOfTheEstimatesIsBackedUpAndRestored()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(820, "S-82", 8200)
        Dim messages = MitSchaetzung(820, 8200, Sub(form, grid) MitDialog(Bestaetigen, Sub() Klick(form, "mnuTeilsicherungKostenplanung")))
        Dim ordner As String = Sicherung(messages)
        Assert.Contains("IDs=8200", File.ReadAllLines(Path.Combine(ordner, "Sicherung.txt")))

        Dim projekt As String = WinPfad("PROJEKT") & "PROJEKT.BP3DB"
        TestSetup.Execute(projekt, "DELETE FROM BKBNet WHERE ID = 8200")
        TestSetup.Execute(projekt, "DELETE FROM Projekt WHERE ID = 820")
        File.Delete(kg.FullDatabaseName)
        TestSetup.ShowMainWindow(Sub(form) MitDatei(Path.Combine(ordner, "Sicherung.txt"), Sub() Klick(form, "mnuTeilruecksicherungKostenplanung")))
        Assert.Single(Lies(projekt, "SELECT ID FROM BKBNet WHERE ID = 8200"))
        Assert.True(File.Exists(kg.FullDatabaseName))
    End Sub

    ''' <summary>
    ''' The file sets: a project backup takes the project's estimates, LVs and calculation with
    ''' the project file, an estimate backup only the estimate file and the project file; a
    ''' restore of projects puts them back.
    ''' </summary>
    <Fact>
    Public Sub ProjectBackupHoldsEstimatesLvsAndCalculation()
        Strukturen()
        Dim kg As cKoBKBNetDetail = NeuesProjekt(830, "S-83", 8300)
        File.WriteAllText(WinPfad("LV") & "S-83__01.BP3LV", "")
        File.WriteAllText(WinPfad("LV") & "S-84__01.BP3LV", "")
        File.WriteAllText(WinPfad("KALKULATION") & "S-83.BP3EK", "")
        Dim messages = MitSchaetzung(830, 8300, Sub(form, grid) MitDialog(Bestaetigen, Sub() Klick(form, "mnuSichernProjekte")))
        Dim ordner As String = Sicherung(messages)
        Assert.Equal({"Datei=BKB|S-83.BP3KS", "Datei=LV|S-83__01.BP3LV", "Datei=KALKULATION|S-83.BP3EK", "Datei=PROJEKT|PROJEKT.BP3DB"}, Inhalt(ordner))

        File.Delete(WinPfad("LV") & "S-83__01.BP3LV")
        TestSetup.ShowMainWindow(Sub(form) MitDatei(Path.Combine(ordner, "Sicherung.txt"), Sub() Klick(form, "mnuZuruecksichernProjekte")))
        Assert.True(File.Exists(WinPfad("LV") & "S-83__01.BP3LV"))
    End Sub

    ''' <summary>The element catalogue is backed up and restored; the restore drops the catalogue's cache.</summary>
    <Fact>
    Public Sub ElementCatalogueIsBackedUpAndRestored()
        Dim katalog As String = WinPfad("ELEMENTE") & "ELKAT_Net.BP3DB"
        Directory.CreateDirectory(WinPfad("ELEMENTE"))
        File.WriteAllText(katalog, "Katalog")
        File.WriteAllText(WinPfad("ELEMENTE") & "ELKAT_Net_Cache.BP3DB", "Cache")
        Dim messages = TestSetup.ShowMainWindow(Sub(form) Klick(form, "mnuSichernElementkatalog"))
        Dim ordner As String = Sicherung(messages)
        Assert.Contains("Datei=ELEMENTE|ELKAT_Net.BP3DB", Inhalt(ordner))

        File.WriteAllText(katalog, "verdorben")
        TestSetup.ShowMainWindow(Sub(form) MitDatei(Path.Combine(ordner, "Sicherung.txt"), Sub() Klick(form, "mnuZuruecksichernElementkatalog")))
        Assert.Equal("Katalog", File.ReadAllText(katalog))
        Assert.False(File.Exists(WinPfad("ELEMENTE") & "ELKAT_Net_Cache.BP3DB"))
    End Sub
End Class
