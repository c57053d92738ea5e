Imports System.IO
Imports Autodesk.Revit.DB
Imports Microsoft.Win32
Imports Xunit

''' <summary>The Revit side: the viewer that the registry names for .rvt files.</summary>
Public Class RevitTests
    ''' <summary>
    ''' A new random folder under the temp path for each test instance; xUnit builds a new instance
    ''' of the class for every test, so the two tests do not share registry files or output files.
    ''' </summary>
    Private ReadOnly Folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName

    <Fact>
    Public Sub StartRevitStartsTheApplicationThatTheRegistryNames()
        ' This machine's settings: Mono keeps the registry in files, here in the test's own folder.
        Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", Path.Combine(Folder, "registry"))
        Dim viewer = Path.Combine(Folder, "revit.sh")
        ' The viewer is a shell script that writes the arguments it receives into args.txt, so the
        ' test can read back the command line the program built. chmod is awaited so the script is
        ' executable before anything starts it.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$@"" > """ & Path.Combine(Folder, "args.txt") & """" & vbLf)
        Process.Start("chmod", "+x " & viewer).WaitForExit()
        ' .rvt points to the ProgID Revit.Project, whose shell\open\command holds the program;
        ' GetRegisteredApplication follows this chain from the extension.
        Using key = Registry.ClassesRoot.CreateSubKey(".rvt")
            key.SetValue("", "Revit.Project")
        End Using
        ' A Windows path, as Revit registers itself; its switches are dropped.
        Using key = Registry.ClassesRoot.CreateSubKey("Revit.Project\shell\open\command")
            key.SetValue("", viewer.Replace("/", "\") & " /language DEU")
        End Using

        Dim connect As New bpCadZENNOMEXConnect.CadRevitConnect
        ' The registered command comes back as stored, backslashes and switches included; only the
        ' start drops the switches.
        Assert.Equal(viewer.Replace("/", "\") & " /language DEU", connect.GetRegisteredApplication("rvt"))
        ' No key exists for .ifc in this registry, and the lookup gives the empty string rather
        ' than Nothing or an exception.
        Assert.Equal("", connect.GetRegisteredApplication("ifc"))
        ' StartRevit returns before the script has run, so the test polls every 50 ms for the
        ' output file, for up to 10 s; if the file never appears, ReadAllText below throws.
        connect.StartRevit("/Projekte/Haus.rvt")
        Dim watch = Stopwatch.StartNew
        Do Until File.Exists(Path.Combine(Folder, "args.txt")) OrElse watch.ElapsedMilliseconds > 10000
            Threading.Thread.Sleep(50)
        Loop
        ' The program puts /viewer before the drawing. echo joins the arguments with blanks, and
        ' Trim removes its line end.
        Assert.Equal("/viewer /Projekte/Haus.rvt", File.ReadAllText(Path.Combine(Folder, "args.txt")).Trim)

        ' A path with a blank reaches the viewer as one argument.
        File.WriteAllText(viewer, "#!/bin/sh" & vbLf & "echo ""$2"" > """ & Path.Combine(Folder, "drawing.txt") & """" & vbLf)
        ' The script now writes only $2, the argument after /viewer; if the path were split at the
        ' blank, $2 would hold just /Projekte/Mein.
        connect.StartRevit("/Projekte/Mein Haus.rvt")
        watch.Restart()
        Do Until File.Exists(Path.Combine(Folder, "drawing.txt")) OrElse watch.ElapsedMilliseconds > 10000
            Threading.Thread.Sleep(50)
        Loop
        Assert.Equal("/Projekte/Mein Haus.rvt", File.ReadAllText(Path.Combine(Folder, "drawing.txt")).Trim)
    End Sub

    <Fact>
    Public Sub HighLightSelectsTheElementsInTheRunningRevit()
        ' Revit's part: the add-in started on the port that CadRevitConnect dials, the drawing open.
        Dim portFile = Path.Combine(RevitHost.Host.PortFolder, "Port.xml")
        ' The host folder's Port.xml is kept, or noted as absent, so that the Finally block can
        ' put it back after the test has put its own file with port 3000 in place.
        Dim savedPortFile = If(File.Exists(portFile), File.ReadAllText(portFile), Nothing)
        File.WriteAllText(Path.Combine(Folder, "Port.xml"), "<PortNumber Number=""3000"" />")
        RevitHost.Host.InstallPortFile(Path.Combine(Folder, "Port.xml"))
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim manifest = Path.Combine(Folder, "RevitTCPServerPlugin.addin")
        ' The add-in manifest is copied with its assembly turned into a full path into the test's
        ' bin folder, so the host can load the plugin although the manifest lies in Folder.
        File.WriteAllText(manifest, File.ReadAllText(Path.Combine(bin, "RevitTCPServerPlugin.addin")).Replace("<Assembly>RevitTCPServerPlugin.dll", "<Assembly>" & Path.Combine(bin, "RevitTCPServerPlugin.dll")))
        Dim host As New RevitHost.Host
        Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, host.Start(manifest))
        Dim connect As New bpCadZENNOMEXConnect.CadRevitConnect
        Try
            Dim drawing = Path.Combine(Folder, "Sample.rvt")
            RevitHost.SampleModel.Create(host.Application, drawing).SaveAs(drawing)
            Dim document = host.Open(drawing)
            ' Door instances only, without the door types; the integer ids of the first two are
            ' the elements to select.
            Dim doors = New FilteredElementCollector(document).OfCategory(BuiltInCategory.OST_Doors).WhereElementIsNotElementType().Select(Function(e) e.Id.IntegerValue).Take(2).ToArray

            ' The host names the drawing, then the elements, by bp_Post.
            Dim post As New bp_Runtime.bp_Post
            ' Each vTag is a command name and its argument joined by Chr(158).
            post.PostSend(bp_Runtime.enumPOST_SenderType.Modul, "Test", 0, bp_Runtime.enumPOST_ReceiverType.Modul, "bpCadZENNOMEXConnect", 0, vTag:="Drawing" & Chr(158) & drawing)
            ' The ids are joined by semicolons, for example 12;15.
            post.PostSend(bp_Runtime.enumPOST_SenderType.Modul, "Test", 0, bp_Runtime.enumPOST_ReceiverType.Modul, "bpCadZENNOMEXConnect", 0, vTag:="Highlight" & Chr(158) & String.Join(";", doors))

            Dim selection As Integer() = Nothing
            Dim watch = Stopwatch.StartNew
            Do
                Threading.Thread.Sleep(100)
                ' The selection is read every 100 ms for up to 30 s and sorted, so the comparison
                ' does not depend on the order Revit returns. If the time runs out, the empty
                ' selection fails the assertion.
                selection = New Autodesk.Revit.UI.UIDocument(document).Selection.GetElementIds().Select(Function(i) i.IntegerValue).OrderBy(Function(i) i).ToArray
            Loop Until selection.Length > 0 OrElse watch.ElapsedMilliseconds > 30000
            Assert.Equal(doors.OrderBy(Function(i) i), selection)
        Finally
            ' Runs whether or not the assertions pass, so the TCP link, the host and the port file
            ' are always cleaned up.
            connect.StopTCP()
            host.Stop()
            If savedPortFile IsNot Nothing Then File.WriteAllText(portFile, savedPortFile) Else File.Delete(portFile)
        End Try
    End Sub
End Class
