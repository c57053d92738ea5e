Imports System.IO
Imports System.Reflection
Imports bpEleKatBase.bpEleKat
Imports bpEleKatDB
Imports torviNex
Imports Xunit

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' bpEleStarter: the program starts, with and without arguments, and a second start hands its
''' arguments to the running one. The tests run on a copy of the default AldeTra.INI in a folder of
''' their own that ALDETRA_INI_DIR names, with the example's data and a catalogue made by its MDI import.
''' </summary>
Public Class StartTests
    Private Shared ReadOnly IniFolder As String = Prepare()

    Private Shared Function Prepare() As String
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AldeTra.INI"), Path.Combine(folder, "AldeTra.INI"))
        Environment.SetEnvironmentVariable("ALDETRA_INI_DIR", folder)
        EleKatDaten.EleKatDaten.Make()
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Struktur.bp3db", New cBaseElementKatalog_Elemente().FullDatabaseName, True)
        File.Copy(WinPfad("STRUKTUREN") & "ELKAT_Net_Cache_Struktur.bp3db", New cBaseElkat_Cache().FullDatabaseName, True)
        Dim kat As New ClassElementKatalog(True)
        kat.ImportFromMDIFile(kat.CreateElementCacheByNumber(), EleKatDaten.EleKatDaten.MdiFile(), kat.StartElement.Item, 2, "HOC")
        kat.CreateElementCache(kat.StartElement)
        kat.CreateContainerCache()
        kat.SaveElementeToDB()
        Return folder
    End Function

    Private ReadOnly Separator As String = Chr(158)

    Public Sub New()
        Assert.NotNull(IniFolder)
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToList()
            open.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' The catalogue windows open now, once each has loaded the catalogue.
    ''' </summary>
    Private Function Katalogfenster() As List(Of FormElementKatalog)
        Dim until As Date = Now.AddSeconds(30)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(20)
            Dim windows = Application.OpenForms.OfType(Of FormElementKatalog)().ToList()
            If windows.Count > 0 AndAlso windows.All(Function(w) Tree(w).Rows.Count > 1) Then Return windows
        Loop Until Now > until
        Throw New TimeoutException()
    End Function

    Private Function Tree(form As FormElementKatalog) As EleTreeGrid
        Return CType(GetType(FormElementKatalog).GetProperty("BechFlexTree", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form, Nothing), EleTreeGrid)
    End Function

    Private Function Selected(form As FormElementKatalog) As String
        Dim grid As EleTreeGrid = Tree(form)
        For i As Integer = 1 To grid.Rows.Count - 1
            If grid.Rows(i).Selected Then Return CStr(grid(i, grid.GetCol("Nummer")))
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' A start of the program with these arguments, as Form1 takes them when it loads.
    ''' </summary>
    Private Sub Start(ParamArray args As String())
        Dim starter As New bpEleStarter.Form1
        GetType(bpEleStarter.Form1).GetMethod("OpenKatalog", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(starter, {args.ToList()})
    End Sub

    <Fact>
    Public Sub TheArgumentsOfTheStartPresetTheCatalogueWindow()
        Start("elenr=1012.100" & Separator & "receiver=KOSTENPLANUNG" & Separator & "unbekannt=1")
        Dim window As FormElementKatalog = Katalogfenster().Single()
        Assert.Equal("1012.100", Selected(window))
        Assert.Equal("KOSTENPLANUNG", window.ReceiverName)
        window.Dispose()

        Start("filter=4")
        window = Katalogfenster().Single()
        Assert.Equal(4, window.InitialFilter)
        Dim grid As EleTreeGrid = Tree(window)
        Assert.Contains("1012.120", Enumerable.Range(1, grid.Rows.Count - 1).Select(Function(i) CStr(grid(i, grid.GetCol("Nummer")))))
        window.Dispose()

        ' Without arguments the catalogue opens as it is.
        Start()
        window = Katalogfenster().Single()
        Assert.Null(window.ReceiverName)
        Assert.Null(Selected(window))
    End Sub

    <Fact>
    Public Sub ASecondStartOpensWhatItsArgumentsAskForInTheRunningProgram()
        Start("elenr=1012.100")
        Katalogfenster()
        ' What the application framework raises in the running program when the program is started again.
        Dim application As Object = Activator.CreateInstance(GetType(bpEleStarter.Form1).Assembly.GetType("bpEleStarter.My.MyApplication"), True)
        application.GetType().GetMethod("MyApplication_StartupNextInstance", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(application,
            {application, New Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs(New ObjectModel.ReadOnlyCollection(Of String)({"elenr=1012.100" & Separator & "receiver=AVA"}), True)})
        Dim windows As List(Of FormElementKatalog) = Katalogfenster()
        Assert.Equal(2, windows.Count)
        Assert.Equal("AVA", windows.Single(Function(w) w.ReceiverName IsNot Nothing).ReceiverName)
    End Sub

    <Fact>
    Public Sub TheProgramStartsWithAndWithoutArgumentsAndASecondStartEnds()
        Dim program As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "bpEleStarter.exe")
        Dim first As Process = Process.Start(New ProcessStartInfo("mono", """" & program & """") With {.UseShellExecute = False})
        Try
            Threading.Thread.Sleep(8000)
            Assert.False(first.HasExited)
            ' The second start hands its arguments to the first and ends.
            Dim second As Process = Process.Start(New ProcessStartInfo("mono", """" & program & """ ""elenr=1012.100" & Separator & "receiver=AVA""") With {.UseShellExecute = False})
            Assert.True(second.WaitForExit(20000))
            Assert.Equal(0, second.ExitCode)
            Assert.False(first.HasExited)
        Finally
            If Not first.HasExited Then first.Kill()
        End Try
    End Sub
End Class
