' Shows a dialog hosting a WebView2 browser. Load starts the browser initialization into a
' per-assembly data folder and keeps the task in _InitTask. Shown then runs DoInit, which passes
' the key from _Data to _Sender and either navigates to _Sender.GuiUrl or cancels and closes.
' ShowHome postpones navigation until _InitTask has finished. Each navigation to
' _Sender.CallBackUrl is cancelled: in edit mode it closes the dialog with OK, otherwise it raises
' DataAvail and counts the transfer. Window bounds are restored in the constructor and saved on
' closing.
Imports Microsoft.Web.WebView2.Core
Friend Class TfrmGUI
    Private _Sender As TBIMProxyFriend
    Private _Data As TBPBIMSetData

    ''' <summary>
    ''' Counts callback hits outside edit mode and is shown in the status strip.
    ''' </summary>
    Private _Count As Integer = 0
    ''' <summary>
    ''' Set by the Load handler; ShowHome checks it so the URL is never set on an uninitialized
    ''' WebView2.
    ''' </summary>
    Private _InitTask As Task = Nothing
    Public Delegate Sub SetUrlDelegate(ByVal NewUrl As String)

    Public Sub New(ASender As TBIMProxyFriend, AData As TBPBIMSetData)
        InitializeComponent()
        LoadSetting_FRMStartLocationSize()
        _Sender = ASender
        _Data = AData
    End Sub

    Private Sub DoInit()
        If Not IsNothing(_Sender) Then
            ' A False result cancels the dialog without showing any page.
            If _Sender.SetBimKeyGui(_Data.BIMKey) Then
                ShowHome(_Sender.GuiUrl)
            Else
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
            End If
        Else
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End If
    End Sub

    Private Sub ShowLoading()
        Me.Cursor = Cursors.WaitCursor
        Me.ToolStripStatusLabelLoading.Text = "Lade..."
        Me.ToolStripProgressBarLoading.Style = ProgressBarStyle.Marquee
        Me.ToolStripProgressBarLoading.MarqueeAnimationSpeed = 30
        Me.Refresh()
    End Sub

    Private Sub StopLoading()
        Me.ToolStripStatusLabelLoading.Text = ""
        Me.ToolStripProgressBarLoading.MarqueeAnimationSpeed = 0
        Me.ToolStripProgressBarLoading.Style = ProgressBarStyle.Continuous
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ShowHome(NewUrl As String)
        If Me.WebView21.InvokeRequired Then
            ' Re-enters ShowHome on the UI thread that owns the control.
            Me.WebView21.BeginInvoke(New SetUrlDelegate(AddressOf ShowHome), New Object() {NewUrl})
        Else
            If Not IsNothing(_InitTask) AndAlso Not _InitTask.IsCompleted Then
                ' Reruns ShowHome on the UI context once initialization completes.
                ' FromCurrentSynchronizationContext works here because the InvokeRequired branch
                ' has already moved the call onto the UI thread.
                _InitTask.ContinueWith(Sub(t) ShowHome(NewUrl), TaskScheduler.FromCurrentSynchronizationContext())
            Else
                Me.WebView21.Source = New Uri(NewUrl)
            End If
        End If
        If _Sender.Online Then
            Me.Text = "DBD-BIM Online"
        Else
            Me.Text = "DBD-BIM Offline"
        End If
    End Sub

    Private Sub TfrmGUI_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveSetting_FRMStartLocationSize()
    End Sub

    Sub LoadSetting_FRMStartLocationSize()
        Dim Wert As String = ""
        Wert = Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Eintrag("bp_DBDBIMClientLibrary", "frmGUI", "")
        Qualevia.Allgemein.Base.ModBpIniNET.LoadSettingStringToForm(Me, Wert)
    End Sub

    Private Sub SaveSetting_FRMStartLocationSize()
        ' The window's bounds are not saved while it is minimized.
        If Me.WindowState <> FormWindowState.Minimized Then
            Dim Wert As String = Qualevia.Allgemein.Base.ModBpIniNET.BuildSettingsStringOfForm(Me)
            Qualevia.Allgemein.Base.ModBpIniNET.Calletra_Schreiben("bp_DBDBIMClientLibrary", "frmGUI", Wert)
        End If
    End Sub

    Private Sub WebView21_NavigationStarting(sender As Object, e As CoreWebView2NavigationStartingEventArgs) Handles WebView21.NavigationStarting
        ' Both URLs are upper-cased, so the match ignores letter case.
        If _Sender.CallBackUrl.ToUpper.Equals(e.Uri.ToString.ToUpper) Then
            ' Cancelling keeps the callback page from loading, so the current page stays visible.
            e.Cancel = True
            If Not _Data.Edit Then
                _Count += 1
                _Data.SendDataAvailable(1)
                Me.ToolStripStatusLabelItemCount.Text = "Übernommene Daten: " & _Count
            End If
            If _Data.Edit Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Else
            ' These settings are set again on each navigation that is not the callback.
            WebView21.CoreWebView2.Settings.IsStatusBarEnabled = False
            WebView21.CoreWebView2.Settings.AreDefaultContextMenusEnabled = False
            ShowLoading()
        End If
    End Sub

    Private Sub WebView21_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles WebView21.NavigationCompleted
        StopLoading()
    End Sub

    Private Sub TfrmGUI_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        DoInit()
    End Sub

    Private Sub WebView21_Click(sender As Object, e As EventArgs) Handles WebView21.Click

    End Sub

    Private Sub TfrmGUI_Move(sender As Object, e As EventArgs) Handles Me.Move
        If Qualevia.Allgemein.Base.modDebug.IsDesignNET Then
            Dim myDebug As String = " IsDebug(left;right;width;hight): " & Me.Left.ToString & ";" & Me.Top.ToString & ";" & Me.Width.ToString & ";" & Me.Height.ToString
            ' IndexOf > 0 detects a debug suffix from an earlier move. Keeping 14 characters
            ' leaves "DBD-BIM Online", and keeping 15 leaves "DBD-BIM Offline".
            If Me.Text.IndexOf(" IsDebug(left;right;width;hight): ") > 0 Then
                Me.Text = Me.Text.Substring(0, IIf(Me.Text.Contains("Online"), 14, 15))
            End If
            Me.Text = Me.Text & myDebug
        End If
    End Sub

#Region "WebView2"
    Private Async Sub TfrmGUI_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim userDataFolder As String = ""
        ' The resulting path is the local application data folder, then a vendor folder, then the
        ' executing assembly's name, so each assembly keeps its own browser profile.
        userDataFolder = System.IO.Path.Combine(System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData), "QUALEVIA Software")
        userDataFolder = System.IO.Path.Combine(userDataFolder, System.Reflection.Assembly.GetExecutingAssembly().GetName.Name)

        _InitTask = InitializeCoreWebView2Async(userDataFolder)
        Await _InitTask
    End Sub

    ''' <summary>
    ''' Initialize the webview with our environment that is
    ''' initialized with the specified environment options.
    ''' </summary>
    Private Async Function InitializeCoreWebView2Async(Optional ByVal userDataFolder As String = "") As Task
        Dim options As CoreWebView2EnvironmentOptions = Nothing
        Dim environment As CoreWebView2Environment = Nothing
        ' With no folder given, the temp path plus the assembly name is used.
        If String.IsNullOrEmpty(userDataFolder) Then userDataFolder = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.Reflection.Assembly.GetExecutingAssembly().GetName.Name)
        ' Passing Nothing for the browser folder selects the installed WebView2 runtime, and
        ' Nothing for options uses the defaults.
        environment = Await CoreWebView2Environment.CreateAsync(Nothing, userDataFolder, options)
        Await Me.WebView21.EnsureCoreWebView2Async(environment)
    End Function
#End Region

End Class
