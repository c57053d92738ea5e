' Exposes a COM-visible entry point that connects to the remote tendering API, opens its start
' page in a WebView2 browser form, and hands exported data back to the host. StartAde builds the
' AdeApi session, checks that the WebView2 runtime is present, creates the form and wires up a
' scripting callback object. That object's Export and DragStart events lead to Post and to a drag
' operation. Post raises DataAvailable when a listener is attached, and otherwise sends the tag
' through a bp_Post COM object created on first use. GetData pulls the marked items through Export
' and, for GAEB 2000, converts GAEB XML using a temporary file, and closing the form disconnects
' the session and releases the COM post object.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports Qualevia.Allgemein.Base

''' <summary>
''' The three GUID constants fix the COM class, interface and event-interface identities that COM
''' clients bind to, so they must stay the same from build to build.
''' </summary>
<ComClass(ClassAdeApi.ClassId, ClassAdeApi.InterfaceId, ClassAdeApi.EventsId)> _
Public Class ClassAdeApi
    Implements IDisposable

    Public Const ClassId As String = "134287D0-0F17-4D2C-9DFE-B6202E96F28C"
    Public Const InterfaceId As String = "7A30E88B-FCEC-4A6B-9D29-54C160DC35D1"
    Public Const EventsId As String = "E0679281-3C4F-468E-BC32-5F4486C50F14"

    ' Your Software needs to apply for a Software-ID within the ausschreiben.de-Network:
    ' Ihre Software muss eine Software-ID auf "ausschreiben.de" abfragen:
    Private ReadOnly mAdeApiUrl As String = Settings.Default.AdeApiUrl
    ''' <summary>
    ''' Version segment passed to the AdeApi constructor together with the configured URL and the
    ''' software ID.
    ''' </summary>
    Private Const mAdeApiVersion As String = "v2"
    Private Const mSoftwareId As String = "<YOUR-SOFTWARE-ID>"

    ''' <summary>
    ''' Created on demand by StartAde and reset to Nothing whenever the session ends or fails, so
    ''' Nothing means there is no live connection.
    ''' </summary>
    Private mAdeApi As AdeApi
    ''' <summary>
    ''' Set only while a form exists; the Closed handler clears it, and StartAde relies on that to
    ''' detect a form that refused to close.
    ''' </summary>
    Private WithEvents mWebBrowserForm As WebBrowserForm
    ''' <summary>
    ''' Created by the first Post that has no DataAvailable listener, and released through
    ''' ReleaseBpPost when the session ends.
    ''' </summary>
    Private bppost As bp_Runtime.bp_Post

    ''' <summary>
    ''' Closing the form runs the Closing and Closed handlers, which disconnect the session and
    ''' clear the field.
    ''' </summary>
    Public Sub CloseAde()
        If mWebBrowserForm IsNot Nothing Then
            mWebBrowserForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' Each failure path clears mAdeApi so the next call reconnects from scratch; on success the
    ''' form is shown and the session stays connected until the form closes.
    ''' </summary>
    Public Sub StartAde()

        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 1st Command in StartAde", False)

        ' At most one form is kept: an open form is asked to close, and if its Closing handler
        ' cancels because the disconnect failed, the field stays set and the call returns without
        ' starting again.
        If mWebBrowserForm IsNot Nothing Then
            mWebBrowserForm.Close()
            If mWebBrowserForm IsNot Nothing Then Return
        End If

        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 2nd Command in StartAde", False)

        ' Reuses an existing session object; it is Nothing after any earlier close or failure.
        If mAdeApi Is Nothing Then
            mAdeApi = New AdeApi(mAdeApiUrl, mSoftwareId, mAdeApiVersion)
        End If

        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 3rd Command in StartAde", False)

        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 4th Command in StartAde", False)

        ' The result decides between showing the browser and reporting the failure; on failure the
        ' session is dropped so the next call builds a new one.
        Dim result As AdeApiResult = mAdeApi.ConnectStartPageAsync()
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 5th Command in StartAde", False)

        If result.IsSuccess Then
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 6th Command in StartAde", False)
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 7th Command in StartAde", False)
            ' The handler object is handed to the form as its scripting bridge, so calls made from
            ' the page surface as these two events.
            Dim ah As New AdeApiCallbackHandlerObjectForScripting()
            AddHandler ah.Export, AddressOf ApiCallback_Export
            AddHandler ah.DragStart, AddressOf ApiCallback_DragStart

            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 8th Command in StartAde", False)


            ' bRuntimeInstalled stays True only if the runtime version can be read; a throw means
            ' WebView2 is missing, and no form is created.
            Dim bRuntimeInstalled As Boolean = True
            Try
                Dim ver As String = ""
                ver = Microsoft.Web.WebView2.Core.CoreWebView2Environment.GetAvailableBrowserVersionString()
                ' The detected runtime version is shown only when the design flag is set.
                If modDebug.IsDesignNET = True Then
                    MsgBox("WebView2-Runtime-Version: " & ver)
                End If
            Catch ex As Exception
                bRuntimeInstalled = False
                MsgBox(ModAllgTranNet.Trt("Das Programm ") & """Microsoft Edge WebView2-Runtime""" & ModAllgTranNet.Trt(" ist notwendig aber nicht installiert.") & vbNewLine & vbNewLine & ModAllgTranNet.Trt("Bitte kontaktieren Sie Ihren IT-Support!"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "ausschreiben.de")
            End Try

            If bRuntimeInstalled Then
                ' If WebView2 core initialization did not complete during construction, the form
                ' is torn down at once below.
                mWebBrowserForm = New WebBrowserForm(mAdeApi.StartUpUri, ah)
                If Not mWebBrowserForm Is Nothing AndAlso mWebBrowserForm.bCoreWebView2InitializationCompleted = False Then
                    If FunktionenNET.bIstEntwicklungNET() Then MsgBox(ModAllgTranNet.Trt("Beim Starten der ""ausschreiben.de""-Schnittstelle, ist ein Fehler aufgetreten"), MsgBoxStyle.Critical + MsgBoxStyle.SystemModal, "ausscheieben.de")
                    If Not mWebBrowserForm Is Nothing Then
                        ' The local copy keeps a reference for Dispose, because calling
                        ' WebbrowserForm_Closed sets mWebBrowserForm to Nothing.
                        Dim frmInit As WebBrowserForm = mWebBrowserForm
                        If mAdeApi.IsConnected Then mAdeApi.Disconnect()
                        mAdeApi = Nothing
                        ReleaseBpPost()
                        ' The handlers are called directly with Nothing arguments to run the same
                        ' cleanup as a real close; mAdeApi is already Nothing, so Closing does no
                        ' disconnect here.
                        WebbrowserForm_Closing(Nothing, Nothing)
                        WebbrowserForm_Closed(Nothing, Nothing)
                        frmInit.Dispose()
                    End If
                    modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 9th Command in StartAde", False)
                End If

                ' After the teardown above the field is Nothing and this block is skipped; it runs
                ' only for a form that initialized.
                If Not mWebBrowserForm Is Nothing Then
                    AddHandler mWebBrowserForm.Closing, AddressOf WebbrowserForm_Closing
                    AddHandler mWebBrowserForm.Closed, AddressOf WebbrowserForm_Closed
                    modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 10th Command in StartAde", False)
                    ' The form is shown only while the session reports a connection; otherwise the
                    ' form, never shown, goes through the same teardown as an initialization
                    ' failure.
                    If Not mAdeApi Is Nothing AndAlso mAdeApi.IsConnected Then
                        mWebBrowserForm.Show()
                    Else
                        Dim frmUnused As WebBrowserForm = mWebBrowserForm
                        mAdeApi = Nothing
                        ReleaseBpPost()
                        WebbrowserForm_Closing(Nothing, Nothing)
                        WebbrowserForm_Closed(Nothing, Nothing)
                        mWebBrowserForm = Nothing
                        frmUnused.Dispose()
                        Return
                    End If
                    modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 11th Command in StartAde", False)
                End If
            End If
        Else
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> ClassAdeApi.StartAde -> 12th Command in StartAde", False)
            ' On this failure path the result's message is shown and no form is created.
            ShowAdeApiResultMessagebox(result)
            mAdeApi = Nothing
        End If

    End Sub

    ''' <summary>
    ''' The drag carries only a fixed text marker, not the exported data.
    ''' </summary>
    Private Sub ApiCallback_DragStart(ByVal sender As Object, ByVal e As AdeApiCallbackExportEventArgs)
        Dim oData As New DataObject(DataFormats.Text, "ausschreiben.de")
        mWebBrowserForm.WebBrowserStartDrag(oData)
    End Sub

    ''' <summary>
    ''' No data travels with this notification; GetData returns the content when asked.
    ''' </summary>
    Private Sub ApiCallback_Export(ByVal sender As Object, ByVal e As AdeApiCallbackExportEventArgs)
        Post("ausschreiben.de")
    End Sub

    ''' <summary>
    ''' Always exports the marked items. For the default GAEB 2000 the API is asked for GAEB XML,
    ''' which is converted locally, while other formats are requested directly. An exception or a
    ''' failed export yields an empty string.
    ''' </summary>
    Public Function GetData(Optional ByVal ExportFormat As AdeExportFormat = AdeExportFormat.Gaeb2000) As String

        Dim s As String = ""

        Try

            Dim GaebXML As String = ""
            If ExportFormat = AdeExportFormat.Gaeb2000 Then
                GaebXML = Export(source:=AdeExportSource.Marked, ExportFormat:=AdeExportFormat.GaebXml)
                s = ConvertGAEBXMLtoGAEB2000(GaebXML)
            Else
                s = Export(source:=AdeExportSource.Marked, ExportFormat:=ExportFormat)
            End If

        Catch ex As Exception

        End Try

        Return s

    End Function


    ''' <summary>
    ''' Writes the XML to a temp file and reads it into one toolbox object to get its outer XML.
    ''' That string is loaded into a second object with GAEB 2000 output enabled, and the written
    ''' bytes are decoded with the default encoding. bcTmp carries success from stage to stage, and
    ''' any failure leaves the result empty.
    ''' </summary>
    Private Function ConvertGAEBXMLtoGAEB2000(ByVal parGaebXML As String) As String
        Dim returnValue As Boolean = False
        Dim returnGaeb2000 As String = ""

        Dim GAEB As GaebToolBoxV330.GX_GAEB = Nothing
        Try

            Dim s As String = ""
            Dim d As String = ""
            Dim tFn As String = Nothing
            Dim bcTmp As Boolean = False
            Dim XM As GaebToolBoxV330.GX_GAEB

            Try
                ' An empty temp name skips the write and leaves bcTmp False, so no conversion
                ' runs.
                tFn = ModBpIniNET.GetTempFileName("")
                If tFn.Trim = "" Then
                Else
                    Dim STempWriterTemp As System.IO.StreamWriter
                    STempWriterTemp = My.Computer.FileSystem.OpenTextFileWriter(tFn, False, System.Text.Encoding.Default)
                    STempWriterTemp.WriteLine(parGaebXML)
                    STempWriterTemp.Close()
                    bcTmp = True
                End If
            Catch ex As Exception
                bcTmp = False
                ' returnValue serves here only to block the read stage below.
                returnValue = True
            End Try

            XM = New GaebToolBoxV330.GX_GAEB
            Try
                If bcTmp And Not XM Is Nothing And returnValue = False Then
                    XM.gSetSerialNumber("XXXX-XXXX-XXXX-XXXX-XXXX")
                    XM.gRead(tFn)
                    s = XM.gOuterXml
                    XM.Dispose()
                    XM = Nothing
                    ' The temp file is deleted once its content has been read into s.
                    FunktionenNET.UnserKillNET(tFn, False, False, True)
                    bcTmp = True
                End If
            Catch ex As Exception
                MsgBox("Fehler in bp_AdeApi.dll beim Wandeln von GAEBDAXML-Format zu GAEB2000-Format")
                ' On a read failure the temp file is still deleted, and bcTmp set to False stops
                ' the second stage.
                If bcTmp Then FunktionenNET.UnserKillNET(tFn, False, False, True)
                bcTmp = False
            Finally
                ' Disposes only when the read stage did not reach its own Dispose, since that path
                ' sets XM to Nothing.
                If Not XM Is Nothing Then
                    XM.Dispose()
                    XM = Nothing
                End If
            End Try

            GAEB = New GaebToolBoxV330.GX_GAEB

            If bcTmp And Not GAEB Is Nothing Then
                GAEB.gSetSerialNumber("XXXX-XXXX-XXXX-XXXX-XXXX")
                ' bcTmp now reflects whether loading the string succeeded, and it gates the write.
                bcTmp = GAEB.gReadFromString(s)
            End If

            If bcTmp Then

                GAEB.gSetOptions("enableGaeb2000")
                GAEB.gSetOptions("konverterKey:<KONVERTER-KEY>")

                ' The bytes are decoded with the same default encoding used to write the temp
                ' file.
                Dim buffer() As Byte = GAEB.gWrite
                If buffer IsNot Nothing Then
                    d = System.Text.Encoding.Default.GetString(buffer)
                    ' Empty output is treated as failure and the empty default is returned.
                    If Not d Is Nothing AndAlso d <> "" Then
                        returnGaeb2000 = d
                    End If
                End If
            End If

        Catch ex As Exception
            MsgBox("Fehler in bp_AdeApi.dll beim Wandeln von GAEBDAXML-Format zu GAEB2000-Format")
        Finally
            If Not GAEB Is Nothing Then
                GAEB.Dispose()
                GAEB = Nothing
            End If
        End Try

        Return returnGaeb2000
    End Function

    ''' <summary>
    ''' If the disconnect fails, its message is shown and the close is cancelled, which keeps both
    ''' the session and the form alive. On success the session and the post object are dropped.
    ''' </summary>
    Private Sub WebbrowserForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        If Not mAdeApi Is Nothing AndAlso mAdeApi.IsConnected Then
            Dim res As AdeApiResult = mAdeApi.Disconnect
            If Not res.IsSuccess Then
                ShowAdeApiResultMessagebox(res)
                e.Cancel = True
                Return
            End If
            mAdeApi = Nothing
            ReleaseBpPost()
        End If
    End Sub


    ''' <summary>
    ''' Both handlers are unhooked so that a later form does not call into old subscriptions, and
    ''' the field StartAde checks is cleared.
    ''' </summary>
    Private Sub WebbrowserForm_Closed(ByVal sender As Object, ByVal e As EventArgs)
        RemoveHandler mWebBrowserForm.Closing, AddressOf WebbrowserForm_Closing
        RemoveHandler mWebBrowserForm.Closed, AddressOf WebbrowserForm_Closed
        mWebBrowserForm = Nothing
    End Sub

    ''' <summary>
    ''' Release errors are ignored; the field is cleared either way, so the next Post creates a new
    ''' bp_Post.
    ''' </summary>
    Private Sub ReleaseBpPost()
        If Not bppost Is Nothing Then
            Try
                Marshal.ReleaseComObject(bppost)
            Catch ex As Exception
            End Try
            bppost = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Returns False and shows a message when no connected session exists.
    ''' </summary>
    Private Function EnsureConnectionEstablised() As Boolean
        If mAdeApi Is Nothing OrElse Not mAdeApi.IsConnected Then
            Dim title As String = "Fehler"
            MessageBox.Show("Bitte stellen Sie zuerst eine Verbindung zur API her", title)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Only the display message and title reach the user.
    ''' </summary>
    Private Sub ShowAdeApiResultMessagebox(ByVal result As AdeApiResult)
        Dim hint = If(result.DebugHints Is Nothing, String.Empty, String.Join(",", result.DebugHints))
        MessageBox.Show(result.DisplayMessage, result.DisplayTitle)
    End Sub

    ''' <summary>
    ''' The options are fixed: exchange phase D82, with no attachments, company info or embedded
    ''' pictures. On success the content is downloaded as a string from the returned URI. An API
    ''' failure shows its message, and any download error returns an empty string.
    ''' </summary>
    Private Function Export(ByVal source As AdeExportSource, Optional ByVal ExportFormat As AdeExportFormat = AdeExportFormat.Gaeb2000) As String
        Dim options As New AdeExportOptions(ExportFormat)
        options.GaebExchangePhase = AdeGaebExchangePhase.D82
        options.IncludeAttachments = False
        options.IncludeCompanyInfo = False
        options.EmbedPictures = False


        ' Specify export format and options like this:
        ' Export- Format und -Optionen so angeben:

        Dim exportResult As AdeApiResult = mAdeApi.Export(options, source)
        If Not exportResult.IsSuccess Then
            ShowAdeApiResultMessagebox(exportResult)
            Return ""
        Else
            ' Do something with the result
            ' Do something with the result
            Try
                Dim wc As New System.Net.WebClient()
                Return wc.DownloadString(exportResult.ResultUri)
            Catch ex As Exception
                Return ""
            End Try
        End If

    End Function

    Public Delegate Sub DataAvailableDelegate(ByVal AAvailable As String)

    Public Event DataAvailable As DataAvailableDelegate


    Private Sub Post(ByVal vTag As String)
        ' DataAvailableEvent is the event's implicit backing delegate and is Nothing when no
        ' handler is attached; in that case the tag goes through bp_Post to the receiver named
        ' AVA.
        If Not IsNothing(DataAvailableEvent) Then
            RaiseEvent DataAvailable(vTag)
        Else
            Dim cThisDLL As String = "AVA"
            ' Created on first need and reused until ReleaseBpPost clears it.
            If bppost Is Nothing Then bppost = New bp_Runtime.bp_Post()
            Try
                bppost.PostSend(bp_Runtime.enumPOST_SenderType.POST_SENDER, "bp_AdeApi", 0, bp_Runtime.enumPOST_ReceiverType.POST_RECEIVER, cThisDLL, 0, bp_Runtime.enumPOST_MessageType.POST_MESSAGE, 0, False, Nothing, Nothing, vTag, bp_Runtime.enumCLIP_StorageArea.BP_CLIP_STORAGE_ALL, False, False)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Only records that disposal happened; the connection and the form are released through the
    ''' form's close path.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#Region " IDisposable Support "
    ' Dieser Code wird von Visual Basic hinzugefügt, um das Dispose-Modell richtig zu implementieren.
    Private disposedValue As Boolean ' Dient zur Erkennung redundanter Aufrufe.


#End Region

End Class
