' A form hosting a WebView2 control, with two constructors for two modes. In the scripting mode,
' the constructor starts WebView2 initialisation, then pumps messages until the completion event
' sets a flag; only then does it register the scripting object as "AdeApi" and navigate. In the
' navigation mode, every navigation start goes to a callback that may cancel it. On every form,
' the window placement is loaded on Load and saved on FormClosing, and pressing F1 shows assembly
' version details.
Imports System.IO
Imports Qualevia.Allgemein.Base.ModAllgTranNet
Imports Qualevia.Allgemein.Base.ModBpIniNET
Imports Microsoft.Web.WebView2.Core

Friend Class WebBrowserForm

    ''' <summary>
    ''' Set only by the initialisation-completed handler; the first constructor polls it.
    ''' </summary>
    Public bCoreWebView2InitializationCompleted As Boolean = False
    ''' <summary>
    ''' Assigned only by the navigation constructor, so it stays Nothing in scripting mode.
    ''' </summary>
    Private ReadOnly mNavigationCallbackHandler As AdeApiCallbackHandlerUrlNavigation
    Public Sub New(startupUri As Uri, objectForScripting As AdeApiCallbackHandlerObjectForScripting)
        ' This call is required by the designer.
        InitializeComponent()

        Dim UserDataFolderString As String = ""

        ' The profile lives under LocalApplicationData, in "QUALEVIA Software" and then a folder
        ' named after this assembly.
        UserDataFolderString = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "QUALEVIA Software")
        UserDataFolderString = Path.Combine(UserDataFolderString, Reflection.Assembly.GetExecutingAssembly.GetName.Name)
        ' This is an Async Sub, so it returns at its first Await and the constructor carries on
        ' before the environment exists.
        InitializeCoreWebView2(UserDataFolderString)
        WebBrowser.Source = startupUri
        WebBrowser.EnsureCoreWebView2Async()

        ' DoEvents solange, bis EventCoreWebView2InitializationCompleted ausgelößt wurde
        Dim i As Long
        ' `Application.DoEvents` lets the awaited initialisation continue on this UI thread. The
        ' counter caps the wait at about 100,000,001 rounds of at least 1 ms each, roughly 28
        ' hours or more.
        While bCoreWebView2InitializationCompleted = False AndAlso (i <= 100000000)
            'Für kurze Zeit den aktuellen Thread abgeben
            i += 1
            Application.DoEvents()

            ' Re-checking right after pumping skips the sleep when completion arrived during that
            ' pass.
            If bCoreWebView2InitializationCompleted Then Exit While
            Threading.Thread.Sleep(1)
        End While
        ' If the wait ran out, no host object is registered and no explicit navigation happens,
        ' but the form is still created.
        If bCoreWebView2InitializationCompleted = True Then
            ' Page script reaches this object under the name "AdeApi" through WebView2's
            ' host-object support, so it must be registered before the page loads.
            WebBrowser.CoreWebView2.AddHostObjectToScript("AdeApi", objectForScripting)
            ' Navigating again after registration makes the loaded page see the host object.
            WebBrowser.CoreWebView2.Navigate(startupUri.AbsoluteUri)
        End If
    End Sub

    Public Sub New(startupUri As Uri, navigationCallbackHandler As AdeApiCallbackHandlerUrlNavigation)
        ' This call is required by the designer.
        InitializeComponent()

        mNavigationCallbackHandler = navigationCallbackHandler
        ' CoreWebView2 exists only after its initialisation; the control's own event and Source
        ' serve before that.
        AddHandler WebBrowser.NavigationStarting, AddressOf WebBrowser_Navigating
        WebBrowser.Source = startupUri

    End Sub

    ''' <summary>
    ''' `DoDragDrop` blocks until the drag ends and offers only a copy.
    ''' </summary>
    Public Sub WebBrowserStartDrag(dragData As DataObject)
        WebBrowser.DoDragDrop(dragData, DragDropEffects.Copy)
    End Sub

    Private Sub WebBrowser_Navigating(sender As Object, e As CoreWebView2NavigationStartingEventArgs)
        If mNavigationCallbackHandler IsNot Nothing Then
            Dim targetUri As Uri = Nothing
            ' An empty or blank target reaches the callback as Nothing. A non-empty string that is
            ' not an absolute URI makes the `Uri` constructor throw inside this handler.
            If e.Uri IsNot Nothing AndAlso e.Uri.Trim <> "" Then
                targetUri = New Uri(e.Uri)
            End If

            ' A True result from the callback cancels the navigation before it loads.
            If mNavigationCallbackHandler.Callback(targetUri) Then e.Cancel = True
        End If
    End Sub

    Private Sub LoadSetting_FRMStartLocationSize()
        Dim SettingString As String

        ' The empty default is passed on when no placement was saved yet.
        SettingString = Bechwin_Eintrag("bp_ApeApi", "WebBrowserForm", "")

        '----- FormLöse Settings laden
        LoadSettingStringToForm(Me, SettingString)
    End Sub

    Private Sub SaveSetting_FRMStartElemente()
        Dim SettingString As String

        ' While minimised, nothing is written, so the previously stored placement stays in place.
        If Not (Me.WindowState = FormWindowState.Minimized) Then
            SettingString = BuildSettingsStringOfForm(Me)

            '----- Laden/Speichern 
            Bechwin_Schreiben("bp_ApeApi", "WebBrowserForm", SettingString)
        End If
    End Sub

    Private Sub WebBrowserForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting_FRMStartElemente()
    End Sub

    Private Sub WebBrowserForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadSetting_FRMStartLocationSize()
    End Sub

    '----- Holt die Version der DLL
    Private Sub getAssemblyInfo()
        ' The DLL path is the application directory plus the assembly name and ".dll";
        ' `GetVersionInfo` throws if that file is absent.
        Dim FileInfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath & "\" & My.Application.Info.AssemblyName & ".dll")

        Dim strFileversion As String = "{0}"
        Dim strAssemblyversion As String = "{0}.{1}.{2}.{3}"
        strFileversion = String.Format(strFileversion, FileInfo.FileVersion)
        strAssemblyversion = String.Format(strAssemblyversion,
                                           My.Application.Info.Version.Major,
                                           My.Application.Info.Version.Minor,
                                           My.Application.Info.Version.Build,
                                           My.Application.Info.Version.Revision)

        Dim CurrentVersion As String = ""
        Dim LoadedAssemblies As String = ""

        '----- CurrentVersion auslösen
        CurrentVersion = Bechwin_Eintrag("Programm Version", "Version", "")

        For Each a As System.Reflection.Assembly In My.Application.Info.LoadedAssemblies
            Dim strAssemblyFileversion As String = ""
            Try
                ' Indexing (0) throws when an assembly has no file-version attribute; the catch
                ' turns that into an empty version.
                strAssemblyFileversion = CType(a.GetCustomAttributes(GetType(System.Reflection.AssemblyFileVersionAttribute), False)(0), System.Reflection.AssemblyFileVersionAttribute).Version
            Catch ex As Exception
                strAssemblyFileversion = ""
            End Try
            ' `IIf` returns Object, hence the `ToString` before concatenation.
            LoadedAssemblies &= a.FullName & IIf(a.GlobalAssemblyCache = True, " aus GAC", "").ToString & " Fileversion: " & strAssemblyFileversion & vbNewLine
        Next

        MsgBox("bp_AdeApi.dll" & vbNewLine &
               Trt("Dateiversion") & ": " & strFileversion & vbNewLine &
               Trt("Assemblyversion") & ": " & strAssemblyversion & vbNewLine &
               Trt("QUALEVIA AVA - Version") & ": " & CurrentVersion & vbNewLine & vbNewLine &
               Trt("Geladene Assemblies") & ": " & vbNewLine & LoadedAssemblies,
               MsgBoxStyle.Critical,
               Trt("Info zur ausschreiben.de Schnittstelle"))
    End Sub

    Private Sub WebBrowser_CoreWebView2InitializationCompleted(sender As Object, e As CoreWebView2InitializationCompletedEventArgs) Handles WebBrowser.CoreWebView2InitializationCompleted
        ' Ends the polling loop in the scripting constructor.
        bCoreWebView2InitializationCompleted = True
    End Sub

    Private Sub WebBrowserForm_HelpRequested(sender As Object, hlpevent As HelpEventArgs) Handles Me.HelpRequested
        getAssemblyInfo()
    End Sub

    Private Async Sub InitializeCoreWebView2(Optional userDataFolder As String = "")
        Await InitializeCoreWebView2Async(userDataFolder)
    End Sub

    Private Async Function InitializeCoreWebView2Async(Optional userDataFolder As String = "") As Task
        Dim options As CoreWebView2EnvironmentOptions = Nothing
        Dim env As CoreWebView2Environment = Nothing

        ' Both constructors' callers pass a folder, so the temp-path fallback serves only a call
        ' without one.
        If String.IsNullOrEmpty(userDataFolder) Then
            userDataFolder = Path.Combine(Path.GetTempPath(), Reflection.Assembly.GetExecutingAssembly.GetName.Name)
        End If

        ' Nothing for the browser folder and default options make WebView2 use the installed
        ' runtime with standard settings.
        env = Await CoreWebView2Environment.CreateAsync(Nothing, userDataFolder, options)
        ' Completing this raises `CoreWebView2InitializationCompleted`, which sets the flag.
        Await WebBrowser.EnsureCoreWebView2Async(env)
    End Function
End Class
