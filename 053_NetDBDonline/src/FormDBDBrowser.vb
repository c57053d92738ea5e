''' <summary>
''' Dialog that hosts the online editor. It reports OK once the OK exit URL is reached, or Abort
''' with the exception text in ReturnString when login, editor setup or the download of the edited
''' text fails.
''' </summary>
Public Class FormDBDBrowser

#Region " Declarations "
    ''' <summary>
    ''' Created on the login thread in LoginWs but used on the UI thread in WebBrowser1_Navigated,
    ''' which also logs out and disposes it.
    ''' </summary>
    Private WS As WS_DBD.TSTLBBau_WSDL_V1
    ''' <summary>
    ''' Lets SetUrl re-post itself onto the UI thread when it is called from the login thread.
    ''' </summary>
    Delegate Sub SetUrlDelegate(ByVal NewUrl As String)

    Private _ParentClass As clss_start

    ''' <summary>
    ''' The three status fields are passed to WS.Login; _SessionId is then passed to Clear, GAEBIn,
    ''' Edit, GAEBOut and Logout.
    ''' </summary>
    Private _SessionId As String = ""
    Private _StatusKey As String = ""
    Private _StatusMessage As String = ""
    Private _RefRepItems As String = "Yes"
    Private _SumSubItems As String = "Yes"
    ''' <summary>
    ''' These URLs are passed to GAEBOut, GAEBIn and Edit, then used as the download target, the
    ''' upload target and the first page shown.
    ''' </summary>
    Private _OutGaebUrl As String = ""
    Private _InGaebUrl As String = ""
    Private _StartUrl As String = ""
    ''' <summary>
    ''' Records an abort raised before the window handle exists; FormDBDBrowser_Shown consumes it
    ''' under _AbortLock, so the handle check and the flag cannot race.
    ''' </summary>
    Private _PendingAbort As Boolean = False
    Private ReadOnly _AbortLock As New Object

    ''' <summary>
    ''' Empty means no error; WebBrowser1_Navigated picks OK or Abort from it.
    ''' </summary>
    Public Property ReturnString As String = ""

#End Region

    Public Sub New(ByVal ParentClass As clss_start)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Must be set before InitThread, because LoginWs reads credentials and exit URLs from it.
        _ParentClass = ParentClass
        ShowLoading()
        ' Fügen Sie die Initialisierung nach dem Aufruf von InitializeComponent() hinzu.
        InitThread()
        ShowLoading()

    End Sub

    Private Sub InitThread()

        Dim login As New System.Threading.Thread(AddressOf LoginWs)
        login.Start()

    End Sub

    Private Sub SetUrl(ByVal NewUrl As String)

        ' When called from the login thread, BeginInvoke queues the call on the UI thread without
        ' waiting, and that second call takes the Else branch.
        If WebBrowser1.InvokeRequired Then
            WebBrowser1.BeginInvoke(New SetUrlDelegate(AddressOf SetUrl), New Object() {NewUrl})
        Else
            WebBrowser1.Visible = True
            WebBrowser1.Url = New Uri(NewUrl)
        End If

    End Sub

    Private Sub LoginWs()

        WS = New WS_DBD.TSTLBBau_WSDL_V1

        Try
            WS.Login(_ParentClass.DBD_UserName, _ParentClass.DBD_UserPassWD, _ParentClass.DBD_ApplID, _ParentClass.DBD_ForceLogin, _SessionId, _StatusKey, _StatusMessage)
        Catch gen As Exception
            AbortDialog(gen.Message)
            Exit Sub
        End Try

        Try
            WS.Clear(_SessionId)

            ' Edit receives these as "Yes"/"No" strings; MengeAnUnvollNull becomes "Yes" only when
            ' input text was supplied.
            Dim MengeAnUnvollNull As String = "No"
            Dim EPKurzTextAnUnvollNull As String = "Yes"

            If _ParentClass.DBD_InTextString <> "" Then
                MengeAnUnvollNull = "Yes"
                ' GAEBIn is passed _InGaebUrl, which GAEBINUpload then posts the input text to.
                WS.GAEBIn(_SessionId, _InGaebUrl)
                ' A failed upload only shows a message box and does not abort, so Edit still runs.
                Try
                    GAEBINUpload(_InGaebUrl, Nothing, Nothing, _ParentClass.DBD_InTextString, "RequestData")
                Catch gen As Exception
                    MessageBox.Show(gen.Message)
                End Try
            End If

            ' Both exit URLs go to Edit; WebBrowser1_Navigated compares every navigation against
            ' them to end the dialog.
            WS.Edit(_SessionId, _ParentClass.sOKExitUrl, _ParentClass.sCancelExitUrl, _RefRepItems, _SumSubItems, MengeAnUnvollNull, EPKurzTextAnUnvollNull, _StartUrl)
            SetUrl(_StartUrl)
        Catch gen As Exception
            AbortDialog(gen.Message)
            Exit Sub
        End Try

    End Sub

    Private Sub AbortDialog(ByVal Message As String)

        ' Set before closing, so the caller can read the message once the dialog returns Abort.
        ReturnString = Message
        SyncLock _AbortLock
            ' BeginInvoke needs a window handle; without one the abort waits for the Shown event.
            If IsHandleCreated Then
                BeginInvoke(New MethodInvoker(AddressOf CloseAborted))
            Else
                _PendingAbort = True
            End If
        End SyncLock

    End Sub

    Private Sub CloseAborted()

        DialogResult = DialogResult.Abort
        Close()

    End Sub

    Private Sub ShowLoading()

        Cursor = Cursors.WaitCursor
        ToolStripStatusLabelLoading.Text = "Lade..."
        ToolStripProgressBarLoading.Style = ProgressBarStyle.Marquee
        ToolStripProgressBarLoading.MarqueeAnimationSpeed = 30
        ' Repaints at once, because the constructor calls this before the message loop is running.
        Refresh()

    End Sub

    Private Sub StopLoading()

        ' Wichtig: Property zurücksetzen!
        ToolStripStatusLabelLoading.Text = ""
        ' Setting the speed to 0 before switching to Continuous stops the marquee animation.
        ToolStripProgressBarLoading.MarqueeAnimationSpeed = 0
        ToolStripProgressBarLoading.Style = ProgressBarStyle.Continuous

        Cursor = Cursors.Default

    End Sub

    Private Sub GAEBINUpload(ByVal parUrl As String, ByVal parCookies As System.Net.CookieContainer, ByVal parCredentials As System.Net.CredentialCache, ByVal parText As String, ByVal parFieldName As String)

        Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(parUrl)

        'Resume Cookies

        If parCookies IsNot Nothing Then
            request.CookieContainer = parCookies
        End If

        'Resume Credentials

        If parCredentials IsNot Nothing Then
            request.Credentials = parCredentials
        End If

        'generate Boundary

        Dim boundary As String = Guid.NewGuid().ToString().Replace("-", "")

        'Add headers to request

        request.ContentType = "multipart/form-data; boundary=" & boundary
        request.Method = "POST"

        'BuildMultipartPostData

        Dim postData As System.IO.MemoryStream = New System.IO.MemoryStream
        Dim lineBreak As String = ControlChars.CrLf

        'Build data
        Dim writer As New System.IO.StreamWriter(postData)

        ' The text is encoded as UTF-8, so ms.Length counts bytes, not characters: "Ä" gives 2
        ' bytes and byteSTR has length 2.
        Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(New System.Text.UTF8Encoding().GetBytes(parText), True)
        Dim byteSTR(CInt(ms.Length) - 1) As Byte
        ms.Read(byteSTR, 0, byteSTR.Length)
        'Generate Header
        writer.Write("--" & boundary & lineBreak)
        ' The part's file name is only the name of a freshly created temp file; GetFileName drops
        ' its directory.
        writer.Write("Content-Disposition: form-data; name=""{0}""; filename=""{1}""{2}", parFieldName, System.IO.Path.GetFileName(GetTempFileName()), lineBreak)
        writer.Write("Content-Type: application/octet-stream" & lineBreak & lineBreak)

        writer.Flush()
        postData.Write(byteSTR, 0, byteSTR.Length)
        writer.Write(lineBreak)

        writer.Write("--{0}--{1}", boundary, lineBreak)

        writer.Flush()
        'Send the file
        request.ContentLength = postData.Length
        Using requestStream As System.IO.Stream = request.GetRequestStream()
            postData.WriteTo(requestStream)
        End Using
        postData.Close()
        Dim objHWR As System.Net.HttpWebResponse
        ' The response is only closed; an HTTP error surfaces as a WebException and reaches the
        ' catch in LoginWs.
        objHWR = request.GetResponse
        objHWR.Close()

    End Sub

    Private Function GAEBOUTDownload(ByVal parUrl As String) As String

        Dim objHWR As System.Net.HttpWebResponse = Nothing

        Try

            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.Create(parUrl)

            ' A 90-second timeout, in milliseconds.
            request.Timeout = 90000
            request.AllowWriteStreamBuffering = False
            objHWR = request.GetResponse
            objHWR.GetResponseStream()
            Dim oSR As New System.IO.StreamReader(objHWR.GetResponseStream())
            Dim responseText As String = oSR.ReadToEnd()
            objHWR.Close()
            Return responseText
        Catch ex As System.Net.WebException

            If objHWR IsNot Nothing Then
                objHWR.Close()
            End If

            ' WebException is turned into an empty result plus a message in ReturnString; other
            ' exception types propagate to WebBrowser1_Navigated.
            ReturnString = ex.Message
            Return ""
        Finally
            If objHWR IsNot Nothing Then
                objHWR.Close()
            End If
        End Try

    End Function

    Private Sub WebBrowser1_Navigating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating

        ShowLoading()

    End Sub

    Private Sub WebBrowser1_Navigated(ByVal sender As System.Object, ByVal e As WebBrowserNavigatedEventArgs) Handles WebBrowser1.Navigated

        StopLoading()

        ' An exact string comparison of the whole URL, so any extra query or a trailing slash
        ' makes it fail to match.
        If _ParentClass.sOKExitUrl = e.Url.ToString Then
            WS.GAEBOut(_SessionId, "3.1", _OutGaebUrl)
            Dim lOutText As String = GAEBOUTDownload(_OutGaebUrl)
            ' A failed download left its message in ReturnString: the text is kept and the dialog aborts
            If ReturnString = "" Then _ParentClass.DBD_OutTextString = lOutText
            WS.Logout(_SessionId)
            WS.Dispose()
            DialogResult = If(ReturnString = "", DialogResult.OK, DialogResult.Abort)
            Close()
        ElseIf _ParentClass.sCancelExitUrl = e.Url.ToString Then
            WS.Logout(_SessionId)
            WS.Dispose()
            DialogResult = DialogResult.Cancel
            Close()
        End If

        Text = WebBrowser1.Document.Title

    End Sub

    Private Sub FormDBDBrowser_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown

        ' Shown runs on the UI thread after the handle exists, so a deferred abort can close the
        ' dialog directly.
        SyncLock _AbortLock
            If _PendingAbort Then
                _PendingAbort = False
                CloseAborted()
            End If
        End SyncLock

    End Sub

End Class
