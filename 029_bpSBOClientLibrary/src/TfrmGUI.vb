' Hosts a WebView2 browser that shows a page served through the proxy and catches navigation to
' its callback URL to hand data back. The constructor restores the saved window geometry and keeps
' the proxy and data, Load prepares the browser profile folder, and Shown passes the data to the
' proxy and navigates to its GUI URL. Every other navigation start shows a loading marquee that
' NavigationCompleted stops, colouring the status line by the proxy's last error. Hitting the
' callback URL either counts a transfer and stays open, or, in edit mode, closes the form with OK.
' Closing saves the geometry again.
#Region "Imports"
Imports System.IO
Imports System.Reflection
Imports Microsoft.Web.WebView2.Core
#End Region

Partial Friend Class TfrmGUI


#Region "Constructors"
    Public Sub New(ASender As TSBOProxyFriend, AData As TSetDataGuiData)
        ' This call is required by the designer.
        InitializeComponent()
        ' Runs before the fields are set, so the saved geometry is applied before the form is
        ' first shown.
        LoadSetting_FRMStartLocationSize()

        _Sender = ASender
        _Data = AData
        ' Set only here, after both references are stored.
        Initialized = True

    End Sub

#End Region

#Region "properties private"
    Private _Sender As TSBOProxyFriend
    Private _Data As TSetDataGuiData
    ''' <summary>
    ''' Counts the callback hits handled in non-edit mode; the status bar shows this total.
    ''' </summary>
    Private _Count As Integer = 0
    Private _Initialized As Boolean
#End Region


#Region "properties public"

    Public Property Initialized As Boolean
        Set(value As Boolean)
            _Initialized = value
        End Set
        Get
            Return _Initialized
        End Get
    End Property
#End Region

#Region "Functions priate"

    ''' <summary>
    ''' Returns False only when the proxy rejects the data; with no proxy it sets Cancel on the form
    ''' itself and still returns True.
    ''' </summary>
    Private Function DoInit() As Boolean
        Dim Result As Boolean

        Result = True
        If Not IsNothing(_Sender) Then '2015.04.01
            If _Sender.SetDataGui(_Data) Then
                ShowHome(_Sender.GuiUrl)
            Else
                Result = False
            End If
        Else
            ' Assigning DialogResult on a modally shown form closes it.
            Me.DialogResult = DialogResult.Cancel
        End If
        Return Result
    End Function


#End Region

#Region "Event private"

    Private Sub TfrmGUI_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        'überlagerung 2015.04.09 Reihenfolge Me

        If Not DoInit() Then
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    ''' <summary>
    ''' Lets ShowHome re-post itself to the UI thread with the same URL argument.
    ''' </summary>
    Delegate Sub SetUrlDelegate(NewUrl As String)



    'Note: If you must, you can change the user data folder to any path you want by putting in a string like "C:\location\to\saved\data" instead of userDataFolder

    Private Async Sub TfrmGUI_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim userDataFolder As String
        userDataFolder = ""

        'in AppData/Local is the recommended place for most WebView2 apps, but if you want to put it in the same folder as the executable or somewhere else, you can just add the location to InitializeCoreWebView as shown above

        userDataFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "QUALEVIA Software")
        ' Gives each assembly its own browser profile folder under the user's local application
        ' data.
        userDataFolder = Path.Combine(userDataFolder, Assembly.GetExecutingAssembly().GetName().Name)

        Await InitializeCoreWebView2Async(userDataFolder)
    End Sub
    Private Async Function InitializeCoreWebView2Async(Optional userDataFolder As String = "") As Task

        ' An empty or missing folder falls back to a per-assembly folder in the temp path.
        If String.IsNullOrEmpty(userDataFolder) Then
            userDataFolder = Path.Combine(Path.GetTempPath(), Assembly.GetExecutingAssembly().GetName().Name)
        End If

        Dim Options As CoreWebView2EnvironmentOptions = Nothing
        Dim Env As CoreWebView2Environment = Nothing

        ' Nothing for the browser folder and Nothing options select the installed runtime with
        ' default settings.
        Env = Await CoreWebView2Environment.CreateAsync(Nothing, userDataFolder, Options)
        Await WebView21.EnsureCoreWebView2Async(Env)

    End Function

    Private Sub ShowLoading()
        Me.Cursor = Cursors.WaitCursor
        ToolStripStatusLabelLoading.Text = "Lade..."
        ToolStripProgressBarLoading.Style = ProgressBarStyle.Marquee
        ToolStripProgressBarLoading.MarqueeAnimationSpeed = 30
        Me.Refresh()
    End Sub
    ''' <summary>
    ''' Error shows red, warning blue and information yellow; LastError is cleared afterwards so
    ''' each message appears once.
    ''' </summary>
    Private Sub StopLoading()
        'Fehler?

        If Not IsNothing(_Sender.LastError) Then
            Select Case _Sender.LastError.MessageTyp
                Case TSBOProxyFriend.TSBOLastError.TSBOMessageType.TError
                    ToolStripStatusLabelLoading.BackColor = Color.Red
                Case TSBOProxyFriend.TSBOLastError.TSBOMessageType.TWarning
                    ToolStripStatusLabelLoading.BackColor = Color.Blue
                Case TSBOProxyFriend.TSBOLastError.TSBOMessageType.TInformation
                    ToolStripStatusLabelLoading.BackColor = Color.Yellow

            End Select
            ToolStripStatusLabelLoading.Text = _Sender.LastError.MessageText
            _Sender.LastError = Nothing
        Else
            ' Without an error the label takes the progress bar's background, so no colour from an
            ' earlier message remains.
            ToolStripStatusLabelLoading.BackColor = ToolStripProgressBarLoading.BackColor
            ToolStripStatusLabelLoading.Text = ""
        End If
        ToolStripProgressBarLoading.MarqueeAnimationSpeed = 0
        ToolStripProgressBarLoading.Style = ProgressBarStyle.Continuous
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub ShowHome(ByVal NewUrl As String)

        If WebView21.InvokeRequired Then
            ' BeginInvoke queues the same call on the UI thread; the title update below runs in
            ' this branch as well.
            WebView21.BeginInvoke(New SetUrlDelegate(AddressOf ShowHome), NewUrl)
        Else
            WebView21.Source = New Uri(NewUrl)
        End If
        If _Sender.IsOnlineService() Then
            Text = "STLB-Bau Online"
        Else
            Text = "STLB-Bau Offline"
        End If

    End Sub

#End Region

#Region "Form Events"

    Public Sub LoadSetting_FRMStartLocationSize()
        Dim IniFileValue As String
        IniFileValue = Qualevia.Allgemein.Base.ModBpIniNET.Bechwin_Eintrag("bp_SBOClientLibrary", "frmGUI", "")
        Qualevia.Allgemein.Base.ModBpIniNET.LoadSettingStringToForm(Me, IniFileValue)
    End Sub
    Private Sub SaveSetting_FRMStartLocationSize()
        Dim IniFileValue As String

        ' Geometry is not stored while minimized, so the next start does not restore a minimized
        ' position.
        If Me.WindowState <> FormWindowState.Minimized Then
            IniFileValue = Qualevia.Allgemein.Base.ModBpIniNET.BuildSettingsStringOfForm(Me)
            Qualevia.Allgemein.Base.ModBpIniNET.Bechwin_Schreiben("bp_SBOClientLibrary", "frmGUI", IniFileValue)
        End If
    End Sub

    Private Sub TfrmGUI_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        SaveSetting_FRMStartLocationSize()
    End Sub
    Private Sub WebView21_NavigationCompleted(sender As Object, e As CoreWebView2NavigationCompletedEventArgs) Handles WebView21.NavigationCompleted
        StopLoading()
    End Sub

    Private Sub WebView21_NavigationStarting(sender As Object, e As CoreWebView2NavigationStartingEventArgs) Handles WebView21.NavigationStarting
        ' The whole URL is compared without regard to case, so a callback URL differing only in
        ' letter case still matches.
        If _Sender.CallBackUrl.ToUpper().Equals(e.Uri.ToString().ToUpper()) Then
            '! damit navigation nicht weiter ausgeführt wird cancel Aufrufen!
            e.Cancel = True
            ' Non-edit mode keeps the form open, so the user can send several items and the
            ' counter grows with each one.
            If Not _Data.Edit Then
                Try
                    _Count += 1
                    ' Any exception is shown in a message box, so a failed transfer neither closes
                    ' the form nor stops later callbacks.
                    _Data.SendDataAvailable(1)
                    ToolStripStatusLabelItemCount.Text = String.Format("Übernommene Daten: {0}", _Count)

                Catch ex As Exception
                    MessageBox.Show("WebView21; Error: " & ex.Message)
                End Try
            End If
            ' Edit mode ends on the first callback, returning OK to the code that opened the form.
            If _Data.Edit Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        Else

            ' Re-applied at every non-callback navigation start, before the loading indicator is
            ' shown.
            WebView21.CoreWebView2.Settings.IsStatusBarEnabled = False
            WebView21.CoreWebView2.Settings.AreDefaultContextMenusEnabled = False

            ShowLoading()
        End If

    End Sub

    Private Sub WebView21_MouseDown(sender As Object, e As MouseEventArgs) Handles WebView21.MouseDown
        'close statusline
        If e.Button = MouseButtons.Left Then
            ' A left click also clears the status line and stops the marquee while a page is still
            ' loading.
            StopLoading()
        End If

    End Sub

    Private Sub TfrmGUI_Move(sender As Object, e As EventArgs) Handles Me.Move
        Dim txt As String
        ' Only in the design or debug run is the window geometry appended to the title on each
        ' move.
        If Qualevia.Allgemein.Base.modDebug.IsDesignNET() Then
            txt = " " & "IsDebug(left;right;width;hight): " & Me.Left.ToString() & ";" & Me.Top.ToString() & ";" & Me.Width.ToString() & ";" & Me.Height.ToString()
            If Me.Text.IndexOf(" IsDebug(left;right;width;hight): ") > 0 Then
                ' Cuts back to the base title: 15 characters for "STLB-Bau Online", 16 for
                ' "STLB-Bau Offline", before the new geometry is appended.
                Me.Text = Me.Text.Substring(0, CInt(IIf(Me.Text.Contains("Online"), 15, 16)))
            End If
            Me.Text = Me.Text & txt

        End If

    End Sub

#End Region

End Class
