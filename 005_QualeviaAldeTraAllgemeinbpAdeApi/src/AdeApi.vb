' Builds path-style REST URIs for a remote web API, sends each one as an HTTP request that asks
' for JSON and carries a session header, and deserializes the JSON reply into result objects. A
' session starts with ConnectStartPage or ConnectCatalog, whose reply is kept in mSessionData.
' That field is the shared state read by IsConnected, StartUpUri, PreferedIeModes and the session
' header of every later request; Disconnect clears it. Redirect, export and callback calls need a
' live session and throw InvalidOperationException without one. Each request goes through BuildUri
' or BuildCallbackUri, then DoWebRequest, then ReadJsonResult, while the shared helpers map
' strings from incoming callback URIs back to enum values.
Imports System.IO
Imports System.Net
Imports System.Runtime.Serialization.Json
Imports System.Text

''' <summary>
''' Low-Level-API für die Kommunikation mit den A,de Web-Services.
''' </summary>
Public Class AdeApi
    ''' <summary>
    ''' Sent as the Accept header on every request, so the server answers in the JSON form that
    ''' ReadJsonResult deserializes.
    ''' </summary>
    Private Const mAcceptHeaderJsonValue As String = "application/json"
    ''' <summary>
    ''' Header name for the session id; DoWebRequest sends it on every request, with an empty value
    ''' while no session data is held.
    ''' </summary>
    Private Const mSessionIdHeader As String = "X-Api-Session"

    ' Verschiedene Konstanten für den Aufbau der URLs
    Private Const mMethodStart As String = "startsession"
    ''' <summary>
    ''' Method names form the path segment right after the version, e.g.
    ''' &lt;apiUri&gt;/&lt;version&gt;/redirect/... for GetRedirectUriInternal.
    ''' </summary>
    Private Const mMethodRedirect As String = "redirect"
    Private Const mMethodExport As String = "export"
    Private Const mMethodEnd As String = "endsession"

    ''' <summary>
    ''' GetCallbackType requires this word as the second path segment of a callback URI before it
    ''' looks at the third.
    ''' </summary>
    Private Const mCallbackIdentifier As String = "callback"
    ''' <summary>
    ''' These three callback names are the third path segment of incoming callbacks and are also
    ''' joined with commas into the registercallbacks parameter at session start.
    ''' </summary>
    Private Const mCallbackExport As String = "export"
    Private Const mCallbackDragStart As String = "dragstart"
    Private Const mCallbackLocationChanged As String = "locationchanged"

    ''' <summary>
    ''' Parameter keys; BuildParams writes each one as a /key/value pair in the path, not as a query
    ''' string.
    ''' </summary>
    Private Const mParamSoftware As String = "software"
    Private Const mParamLocation As String = "location"
    Private Const mParamCatalogName As String = "catalogname"
    Private Const mParamRegisterCallbacks As String = "registercallbacks"
    Private Const mParamViewMode As String = "viewmode"
    Private Const mParamExportSource As String = "source"
    Private Const mParamExportPosition As String = "position"

    ''' <summary>
    ''' Only used when parsing incoming callbacks; outgoing requests map AdeLocation.Unkown to the
    ''' start page instead.
    ''' </summary>
    Private Const mLocationUnkown As String = "unknown"
    Private Const mLocationStartPage As String = "startpage"
    Private Const mLocationCatalog As String = "catalog"
    Private Const mLocationNews As String = "news"
    Private Const mLocationMyAccount As String = "myaccount"

    Private Const mViewModeDefault As String = "default"
    Private Const mViewModeWithoutList As String = "withoutlist"
    Private Const mViewModeTree As String = "justtree"

    ''' <summary>
    ''' Export source names; Export sends marked or current, ExportPosition sends position, and
    ''' GetExportSourceCallbackValue maps all four back from callbacks.
    ''' </summary>
    Private Const mExportSourceList As String = "list"
    Private Const mExportSourceMarked As String = "marked"
    Private Const mExportSourceCurrent As String = "current"
    Private Const mExportSourcePosition As String = "position"

    ''' <summary>
    ''' One logger instance shared by all AdeApi objects.
    ''' </summary>
    Private Shared ReadOnly mLogger As ILog = Logger.Instance

    ' Die Session-Daten zwischen speichern
    Private mSessionData As AdeApiResultSessionData

    ''' <summary>
    ''' Set once in the constructor; BuildUri joins apiUri and version as the fixed prefix of every
    ''' method URI.
    ''' </summary>
    Private ReadOnly mVersion As String
    Private ReadOnly mSoftwareId As String
    Private ReadOnly mApiUri As String

    ''' <summary>
    ''' Initialisiert eine neue Instanz der AdeApi-Klasse.
    ''' </summary>
    ''' <param name="apiUri">Adresse des Ade-API-Servers</param>
    ''' <param name="softwareId">Zugewiesene Software-Id</param>
    ''' <param name="version">Unterstützte Version</param>
    Public Sub New(apiUri As String, softwareId As String, version As String)
        ' The values are stored as given; an empty apiUri makes both Connect methods return a
        ' default result without sending anything.
        mApiUri = apiUri
        mVersion = version
        mSoftwareId = softwareId
    End Sub

    ''' <summary>
    ''' Startet eine neue Session, Startpunkt ist die Hauptseite.
    ''' </summary>
    Public Function ConnectStartPage() As AdeApiResult
        Dim ergebnisConnectStartPage As AdeApiResult

        mLogger.Debug("ConnectStartPage:")
        ' Parameters are built even when no request follows; the start-page location never needs a
        ' catalog name.
        Dim param As IEnumerable(Of KeyValuePair(Of String, String)) = GetStartSessionRestParameter(AdeStartLocation.StartPage, Nothing)
        ' Without a base address no URI can be built, so a fresh default result is returned and
        ' mSessionData stays unchanged.
        If String.IsNullOrEmpty(mApiUri) Then
            ergebnisConnectStartPage = New AdeApiResult()
        Else
            ' For example, with softwareId X the path becomes
            ' <apiUri>/<version>/startsession/software/X/location/startpage/registercallbacks/dragstart,export,locationchanged.
            Dim uri As Uri = BuildUri(mMethodStart, param)
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.ConnectStartPage -> nach BuildUri Uri:", False)
            Dim uriOriginalString As String = ""
            Dim uriAbsolutePath As String = ""
            Dim uriAbsoluteUri As String = ""

            ' Each part is copied only when present, so the debug output below never concatenates
            ' Nothing.
            If uri.OriginalString IsNot Nothing Then uriOriginalString = uri.OriginalString
            If uri.AbsolutePath IsNot Nothing Then uriAbsolutePath = uri.AbsolutePath
            If uri.AbsoluteUri IsNot Nothing Then uriAbsoluteUri = uri.AbsoluteUri
            modDebugProg.ProgDebugOut("------uri.OriginalString-----> " & uriOriginalString, False)
            modDebugProg.ProgDebugOut("------ uri.AbsolutePath -----> " & uriAbsolutePath, False)
            modDebugProg.ProgDebugOut("------ uri.AbsoluteUri  -----> " & uriAbsoluteUri, False)
            ' Connect stores the parsed reply in mSessionData as a side effect, which is what
            ' makes IsConnected true afterwards.
            Dim result As AdeApiResult = Connect(uri)


            If result.IsSuccess Then
            End If

            ergebnisConnectStartPage = result
        End If
        Return ergebnisConnectStartPage
    End Function

    Public Function ConnectStartPageAsync() As AdeApiResult
        ' The work runs on a thread-pool thread, but reading Result blocks the caller until it
        ' finishes, and the plain result is returned rather than a Task.
        Return Task.Run(Function() ConnectStartPage()).Result
    End Function

    ''' <summary>
    ''' Startet eine neue Session, Startpunkt ist ein bestimmter Katalog.
    ''' </summary>
    ''' <remarks>
    ''' Ohne Katalognamen wird die Session auf der Startseite begonnen.
    ''' </remarks>
    Public Function ConnectCatalog(catalogName As String) As AdeApiResult
        Dim ergebnisConnectCatalog As AdeApiResult
        mLogger.Debug("ConnectCatalog:")
        ' An empty or missing catalog name falls back to the start-page location inside
        ' GetStartSessionRestParameter; a given name is URI-escaped there.
        Dim param As IEnumerable(Of KeyValuePair(Of String, String)) = GetStartSessionRestParameter(AdeStartLocation.Catalog, catalogName)
        If String.IsNullOrEmpty(mApiUri) Then
            ergebnisConnectCatalog = New AdeApiResult()
        Else
            Dim uri As Uri = BuildUri(mMethodStart, param)
            Dim result As AdeApiResult = Connect(uri)
            If result.IsSuccess Then
            End If
            ergebnisConnectCatalog = result
        End If
        Return ergebnisConnectCatalog
    End Function

    ''' <summary>
    ''' Same blocking pattern as ConnectStartPageAsync: the caller waits for ConnectCatalog to
    ''' finish on a pool thread.
    ''' </summary>
    Public Function ConnectCatalogAsync(catalogName As String) As AdeApiResult
        Return Task.Run(Function() ConnectCatalog(catalogName)).Result
    End Function

    ''' <summary>
    ''' Beendet eine laufende Session.
    ''' </summary>
    ''' <remarks>
    ''' The session will be invalid after ending it.
    ''' </remarks>
    Public Function Disconnect() As AdeApiResult

        ' With no session held, no request is sent and a fresh default result is returned.
        If Not IsConnected Then Return New AdeApiResult
        ' The endsession URI carries no parameters; the session is identified only by the session
        ' header that DoWebRequest adds.
        Dim uri As Uri = BuildUri(mMethodEnd, Nothing)

        Try
            mLogger.Debug("Disconnect:")

            Using response As WebResponse = DoWebRequest(uri)
                ' The reply is read as session data and returned through its AdeApiResult base
                ' type.
                Dim result As AdeApiResult = ReadJsonResult(Of AdeApiResultSessionData)(response)
                mLogger.Debug($"Result: {result}")

                ' Verbindung als getrennt kennzeichnen
                mSessionData = Nothing
                ' mSessionData is cleared only after the reply was read; if the request or parsing
                ' throws, the session data stays and IsConnected remains true.
                Return result
            End Using
        Catch ex As Exception
            ' Any failure, including the rethrow from DoWebRequest, is logged and turned into a
            ' default result instead of propagating.
            mLogger.Debug(ex)
            Return New AdeApiResult()
        End Try
    End Function

    ''' <summary>
    ''' Liefert die Start-URI, welche beim Start der Session zurückgeliefert wurde.
    ''' </summary>
    Public ReadOnly Property StartUpUri As Uri
        Get
            If mSessionData Is Nothing Then
                Return Nothing
            End If

            ' This is whatever URI the server put into the startsession reply.
            Return mSessionData.ResultUri
        End Get
    End Property

    ''' <summary>
    ''' Gibt an, ob die API mit einem Ade API Endpunkt verbunden ist oder nicht.
    ''' </summary>
    Public ReadOnly Property IsConnected As Boolean
        Get
            ' The only connection check in the class; it trusts that a stored reply means a live
            ' session and does not contact the server.
            Return (mSessionData IsNot Nothing)
        End Get
    End Property

    ''' <summary>
    ''' Einsetzbare Sitzungsmodi vom Client
    ''' </summary>
    ''' <returns>Einsetzbare modi</returns>
    Public ReadOnly Property PreferedIeModes As IEnumerable(Of Integer)
        Get
            If Not IsConnected Then
                Return New List(Of Integer)
            End If

            ' Taken from the startsession reply; before a session exists an empty list is returned
            ' instead of Nothing.
            Return mSessionData.RequestedIeMode
        End Get
    End Property

    ''' <summary>
    ''' Liefert die Uri für einen bestimmten Redirect-Punkt.
    ''' </summary>
    ''' <param name="location">Location welche für den Redirect verwendet werden soll</param>
    ''' <returns>Uri</returns>
    Public Function GetRedirectUri(location As AdeLocation) As Uri
        ' A catalog redirect needs a name, which this overload lacks, so Catalog and the unset
        ' value 0 both become the start page.
        If location = AdeLocation.Catalog OrElse location = 0 Then location = AdeLocation.StartPage
        Return GetRedirectUriInternal(location)
    End Function

    ''' <summary>
    '''  Liefert die Uri für einen Katalog-Namen
    ''' </summary>
    ''' <param name="catalog">Der Katalog welcher gesucht wird. Wenn leer, wird die Startseite geliefert</param>
    ''' <returns>Uri</returns>
    Public Function GetRedirectToCatalogUri(catalog As String) As Uri
        ' Null and empty names both give the start-page URI; a real name is URI-escaped in
        ' GetRedirectUriInternal.
        If String.IsNullOrEmpty(catalog) Then
            Return GetRedirectUriInternal(AdeLocation.StartPage)
        Else
            Return GetRedirectUriInternal(AdeLocation.Catalog, catalog)
        End If
    End Function


    ''' <summary>
    ''' Export start
    ''' </summary>
    ''' <param name="options">Export-Optionen</param>
    ''' <param name="positionId">Id der Position</param>
    Public Function ExportPosition(options As AdeExportOptions, positionId As Integer) As AdeApiResult
        ' Unlike the connect and disconnect methods, this check throws instead of returning a
        ' default result.
        If Not IsConnected Then
            Throw New InvalidOperationException("Es wurde noch keine Verbindung zu A.de hergestellt")
        End If

        Dim param As New List(Of KeyValuePair(Of String, String))
        ' The source and position pairs come before the option pairs, e.g. id 42 yields
        ' .../export/source/position/position/42 followed by whatever options.ToParamList returns.
        param.Add(New KeyValuePair(Of String, String)(mParamExportSource, mExportSourcePosition))
        param.Add(New KeyValuePair(Of String, String)(mParamExportPosition, positionId.ToString()))
        ' A Nothing options argument throws NullReferenceException here, outside the Try, so it
        ' reaches the caller.
        param.AddRange(options.ToParamList())

        Dim uri As Uri = BuildUri(mMethodExport, param)

        Try
            mLogger.Debug("Export:")

            Using response As WebResponse = DoWebRequest(uri)
                Dim result As AdeApiResult = ReadJsonResult(Of AdeApiResult)(response)
                mLogger.Debug($"Result: {result}")

                Return result
            End Using
        Catch ex As Exception
            ' Request and parsing failures are logged and replaced by a default result.
            mLogger.Debug(ex.ToString())
            Return New AdeApiResult()
        End Try
    End Function
    ''' <summary>
    ''' Exportiert die markierten oder die aktuellen Positionen
    ''' </summary>
    ''' <param name="options">Export-Optionen</param>
    ''' <param name="source">Quelle für den Export</param>
    Public Function Export(options As AdeExportOptions, source As AdeExportSource) As AdeApiResult
        If Not IsConnected Then
            Throw CreateInvalidOperationException("Es wurde noch keine Verbindung zu A.de hergestellt")
        End If
        Dim result As AdeApiResult

        Dim exportSourceStr As String
        ' Only Marked and Current are accepted; List, Position or any other value throws
        ' ArgumentOutOfRangeException before a request is built.
        Select Case source
            Case AdeExportSource.Marked : exportSourceStr = mExportSourceMarked
            Case AdeExportSource.Current : exportSourceStr = mExportSourceCurrent
            Case Else : Throw CreateArgumentOutOfRangeException("Unbehandelter Typ für Export-Quelle")
        End Select

        Dim param As New List(Of KeyValuePair(Of String, String))
        param.Add(New KeyValuePair(Of String, String)(mParamExportSource, exportSourceStr))
        param.AddRange(options.ToParamList())

        ' For Marked the path becomes .../export/source/marked followed by the option pairs.
        Dim uri As Uri = BuildUri(mMethodExport, param)

        Try
            mLogger.Debug("Export:")

            Using response As WebResponse = DoWebRequest(uri)
                result = ReadJsonResult(Of AdeApiResult)(response)
                mLogger.Debug($"Result: {result}")

                Return result
            End Using
        Catch ex As Exception
            ' Exceptions from DoWebRequest and parsing are swallowed here; only the argument and
            ' connection errors above reach the caller.
            mLogger.Debug(ex)
            Return New AdeApiResult()
        End Try
    End Function
    Public Function ExportAsync(options As AdeExportOptions, source As AdeExportSource) As AdeApiResult
        ' The caller blocks on Result until Export completes on a pool thread; its exceptions
        ' arrive wrapped in an AggregateException.
        Return Task.Run(Function() Export(options, source)).Result
    End Function

    ''' <summary>
    ''' Executes a callback. To check if the callback is supported, call <code>GetCallbackType(callbackUri)</code>
    ''' </summary>
    ''' <param name="callbackUri">The previous received callback-uri</param>
    ''' <param name="options">Export options to apply to the export-webservice-call</param>
    ''' <returns>The result of the export</returns>
    Public Function ExecuteExportCallback(callbackUri As Uri, options As AdeExportOptions) As AdeApiResult
        If Not IsConnected Then
            Throw CreateInvalidOperationException("Es wurde noch keine Verbindung zu A.de hergestellt")
        End If

        ' Only export and dragstart callbacks lead to an export call; a locationchanged callback,
        ' a foreign URI or Nothing returns a default result without a request.
        Dim callbackType As AdeCallbackType = GetCallbackType(callbackUri)
        If Not (callbackType = AdeCallbackType.Export OrElse callbackType = AdeCallbackType.DragStart) Then
            ' Kann nicht ausgeführt werden
            Return New AdeApiResult()
        End If
        ' The server-supplied callback URI is the base, and the export options are appended as
        ' extra /key/value segments.
        Dim uri As Uri = BuildCallbackUri(callbackUri, options.ToParamList())

        Try
            mLogger.Debug("ExecuteExportCallback:")

            Using response As WebResponse = DoWebRequest(uri)
                Dim result As AdeApiResult = ReadJsonResult(Of AdeApiResult)(response)
                mLogger.Debug($"Result: {result}")

                Return result
            End Using
        Catch ex As Exception
            mLogger.Debug(ex)
            ' Failures are reported as an explicit IsSuccess = False result.
            Return New AdeApiResult() With {.IsSuccess = False}
        End Try
    End Function

    Private Function DoWebRequest(uri As Uri) As WebResponse
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.DoWebRequest -> Before WebRequest.Create(uri):", False)
        ' This sets the process-wide protocol list to TLS 1.2 alone on every request, which also
        ' affects other connections made through ServicePointManager in the process.
        System.Net.ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
        ' The cast needs an HTTP or HTTPS URI; other schemes throw InvalidCastException here,
        ' before the Try.
        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(uri), HttpWebRequest)
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.DoWebRequest -> After WebRequest.Create(uri):", False)
        request.Accept = mAcceptHeaderJsonValue
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.DoWebRequest -> 1st ", False)
        ' Before a session exists the header is still sent, with an empty value.
        request.Headers.Add(mSessionIdHeader, If(mSessionData IsNot Nothing, mSessionData.ApiSessionId, String.Empty))
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.DoWebRequest -> 2nd ", False)
        ' Measures only the GetResponse call, so the logged time is the round trip to the server.
        Dim watch As New Stopwatch()
        watch.Start()
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.DoWebRequest -> 3rd ", False)
        Dim response As WebResponse = Nothing
        Try
            ' GetResponse throws a WebException for non-success HTTP status codes as well as for
            ' network errors, so both land in the Catch below.
            response = request.GetResponse()
        Catch e As Exception
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> Exception in AdeApi.DoWebRequest -> Exception-Name: " & e.GetType().Name, False)
            If e IsNot Nothing Then
                If e.Message IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.Message-----:" & e.Message, False)
                End If
                If e.Source IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.Source-------:" & e.Source, False)
                End If
                If e.StackTrace IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.StackTrace-----:" & e.StackTrace, False)
                End If
                If e.TargetSite IsNot Nothing AndAlso e.TargetSite.Name IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.TargetSite-----:" & e.TargetSite.Name, False)
                End If
                If e.InnerException IsNot Nothing Then
                    If e.InnerException.Message IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.Message-----:" & e.InnerException.Message, False)
                    End If
                    If e.InnerException.Source IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.Source-------:" & e.InnerException.Source, False)
                    End If
                    If e.InnerException.StackTrace IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.StackTrace-----:" & e.InnerException.StackTrace, False)
                    End If
                    If e.InnerException.TargetSite IsNot Nothing AndAlso e.InnerException.TargetSite.Name IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.TargetSite-----:" & e.InnerException.TargetSite.Name, False)
                    End If
                End If
            End If
            ' A modal message box blocks the calling thread until the user closes it; the bare
            ' Throw then rethrows the original exception with its stack trace intact.
            MsgBox("Es ist ein Fehler beim Verbindungsversuch (""request.GetResponse"") zu ""ausschreiben.de"" aufgetreten." & vbCrLf & "Fehlerart: " & e.GetType().Name & vbCrLf & "Fehlermessage: " & e.Message, MsgBoxStyle.OkOnly)
            Throw
        End Try
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.DoWebRequest -> 4th ", False)
        If response IsNot Nothing Then
            modDebugProg.ProgDebugOut("-----response.ToString-----" & response.ToString(), False)
        Else
            modDebugProg.ProgDebugOut("-----response is NOTHING-----", False)
        End If
        watch.Stop()
        ' The elapsed time is logged together with the final request URI.
        mLogger.Debug($"Request ({watch.ElapsedMilliseconds}ms): {request.RequestUri}")
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.DoWebRequest -> 5th ", False)
        ' The caller owns the response and must dispose it, which every caller does with a Using
        ' block.
        Return response
    End Function

    ''' <summary>
    ''' Shared by both connect methods; it sets or replaces mSessionData, so a second connect
    ''' overwrites the earlier session without ending it on the server.
    ''' </summary>
    Private Function Connect(uri As Uri) As AdeApiResult
        Try
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.Connect -> Before DoWebRequest(uri):", False)
            Using response As WebResponse = DoWebRequest(uri)
                modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.Connect -> After DoWebRequest(uri):", False)
                ' The field is assigned even when parsing yields Nothing, which leaves IsConnected
                ' false and leads to the IsSuccess = False result below.
                mSessionData = ReadJsonResult(Of AdeApiResultSessionData)(response)
                modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.Connect -> After ReadJsonResult:", False)
                mLogger.Debug($"Result: {mSessionData}")
                If mSessionData IsNot Nothing Then
                    Return mSessionData
                End If
                ' Reached only when the reply parsed to Nothing.
                Return New AdeApiResult() With {.IsSuccess = False}
            End Using
        Catch e As Exception
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> Exception in AdeApi.Connect:", False)
            If e IsNot Nothing Then
                If e.Message IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.Message-----:" & e.Message, False)
                End If
                If e.Source IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.Source-------:" & e.Source, False)
                End If
                If e.StackTrace IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.StackTrace-----:" & e.StackTrace, False)
                End If
                If e.TargetSite IsNot Nothing AndAlso e.TargetSite.Name IsNot Nothing Then
                    modDebugProg.ProgDebugOut("-----e.TargetSite-----:" & e.TargetSite.Name, False)
                End If
                If e.InnerException IsNot Nothing Then
                    If e.InnerException.Message IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.Message-----:" & e.InnerException.Message, False)
                    End If
                    If e.InnerException.Source IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.Source-------:" & e.InnerException.Source, False)
                    End If
                    If e.InnerException.StackTrace IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.StackTrace-----:" & e.InnerException.StackTrace, False)
                    End If
                    If e.InnerException.TargetSite IsNot Nothing AndAlso e.InnerException.TargetSite.Name IsNot Nothing Then
                        modDebugProg.ProgDebugOut("-----e.InnerException.TargetSite-----:" & e.InnerException.TargetSite.Name, False)
                    End If
                End If
            End If
            mLogger.Debug(e.Message)
            ' On an exception the assignment above never happened, so any earlier session data is
            ' still held.
            Return New AdeApiResult() With {.IsSuccess = False}
        End Try
    End Function

    ''' <summary>
    ''' Shared by both public redirect methods; it builds a redirect URI locally and sends no
    ''' request.
    ''' </summary>
    Private Function GetRedirectUriInternal(location As AdeLocation, Optional catalogName As String = Nothing) As Uri
        If Not IsConnected Then
            Throw CreateInvalidOperationException("Es wurde noch keine Verbindung zu A.de hergestellt")
        End If

        Dim locationStr As String
        ' Unkown and any value outside the enum fall back to the start page.
        Select Case location
            Case AdeLocation.Catalog : locationStr = mLocationCatalog
            Case AdeLocation.StartPage : locationStr = mLocationStartPage
            Case AdeLocation.News : locationStr = mLocationNews
            Case AdeLocation.MyAccount : locationStr = mLocationMyAccount
            Case AdeLocation.Unkown : locationStr = mLocationStartPage
            Case Else : locationStr = mLocationStartPage
        End Select

        Dim param As New List(Of KeyValuePair(Of String, String))
        param.Add(New KeyValuePair(Of String, String)(mParamLocation, locationStr))
        If Not String.IsNullOrEmpty(catalogName) Then
            ' The name is escaped because it becomes a path segment, e.g. a name with a space or
            ' slash becomes %20 or %2F.
            param.Add(New KeyValuePair(Of String, String)(mParamCatalogName, Uri.EscapeDataString(catalogName)))
        End If

        ' For example, News gives <apiUri>/<version>/redirect/location/news.
        Return BuildUri(mMethodRedirect, param)
    End Function

    ''' <summary>
    ''' The Class constraint lets the method return Nothing when the response has no stream.
    ''' </summary>
    Private Function ReadJsonResult(Of TType As Class)(response As WebResponse) As TType
        modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.ReadJsonResult -> Before response.GetResponseStream:", False)
        Using jsonStream As Stream = response.GetResponseStream()
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.ReadJsonResult -> Before response.GetResponseStream:", False)
            If jsonStream Is Nothing Then
                modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> jsonStream is NOTHING:", False)
                Return Nothing
            End If
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.ReadJsonResult -> Before DataContractJsonSerializer:", False)
            ' DataContractJsonSerializer fills only members that TType marks as data members, and
            ' it throws a SerializationException on malformed JSON.
            Dim ser As New DataContractJsonSerializer(GetType(TType))
            modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.ReadJsonResult -> Before DirectCast(ser.ReadObject(jsonStream), TType):", False)
            ' The Using block closes the response stream after parsing, while the response itself
            ' is disposed by the caller.
            Dim result As TType = DirectCast(ser.ReadObject(jsonStream), TType)
            If result Is Nothing Then
                modDebugProg.ProgDebugOut("Ausschreiben.de-Protokol bp_AdeApi.dll -> AdeApi.ReadJsonResult -> result is NOTHING:", False)
            End If
            Return result
        End Using
    End Function

    ''' <summary>
    ''' Appends the extra /key/value segments to the callback's absolute form, so the callback's own
    ''' host and path are kept.
    ''' </summary>
    Private Function BuildCallbackUri(callbackUri As Uri, parameters As IEnumerable(Of KeyValuePair(Of String, String))) As Uri
        Dim sb As New StringBuilder()
        sb.Append(callbackUri.AbsoluteUri)
        sb.Append(BuildParams(parameters))
        Return New Uri(sb.ToString(), UriKind.Absolute)
    End Function

    Private Function BuildUri(apiMethodName As String, parameters As IEnumerable(Of KeyValuePair(Of String, String))) As Uri
        Dim sb As New StringBuilder()
        sb.Append(mApiUri)
        sb.Append("/"c)
        sb.Append(mVersion)
        sb.Append("/"c)
        sb.Append(apiMethodName)
        sb.Append(BuildParams(parameters))
        Return New Uri(sb.ToString(), UriKind.Absolute)
    End Function

    ''' <summary>
    ''' Keys and values are appended as they are with no escaping, so callers must escape values
    ''' such as catalog names first.
    ''' </summary>
    Private Function BuildParams(Optional parameters As IEnumerable(Of KeyValuePair(Of String, String)) = Nothing) As String
        If parameters Is Nothing Then
            Return String.Empty
        End If

        Dim sb As New StringBuilder()
        ' For example, [(software, X), (location, news)] becomes /software/X/location/news, with
        ' pairs in list order.
        For Each param As KeyValuePair(Of String, String) In parameters
            sb.Append("/")
            sb.Append(param.Key)
            sb.Append("/")
            sb.Append(param.Value)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' The order is always software, then location (plus catalogname when used), then
    ''' registercallbacks.
    ''' </summary>
    Private Function GetStartSessionRestParameter(startlocation As AdeStartLocation, catalogName As String) As IEnumerable(Of KeyValuePair(Of String, String))
        Dim param As New List(Of KeyValuePair(Of String, String))
        param.Add(New KeyValuePair(Of String, String)(mParamSoftware, mSoftwareId))

        ' The unset value 0 and every case other than a named catalog start the session on the
        ' start page.
        If startlocation = 0 Then
            param.Add(New KeyValuePair(Of String, String)(mParamLocation, mLocationStartPage))
        ElseIf startlocation = AdeStartLocation.Catalog AndAlso Not String.IsNullOrEmpty(catalogName) Then
            param.Add(New KeyValuePair(Of String, String)(mParamLocation, mLocationCatalog))
            param.Add(New KeyValuePair(Of String, String)(mParamCatalogName, Uri.EscapeDataString(catalogName)))
        Else
            param.Add(New KeyValuePair(Of String, String)(mParamLocation, mLocationStartPage))
        End If

        ' The three callback names are joined as dragstart,export,locationchanged and registered
        ' for the session.
        Dim callbacks As String = String.Join(",", New String() {mCallbackDragStart, mCallbackExport, mCallbackLocationChanged})
        param.Add(New KeyValuePair(Of String, String)(mParamRegisterCallbacks, callbacks))
        Return param
    End Function

    Public Shared Function GetLocationCallbackValue(uri As Uri) As AdeLocation
        ' Uri.Segments keep their trailing slash, which is why the search looks for location/ and
        ' the slash is stripped from the next segment.
        Dim segments As New List(Of String)(uri.Segments)
        Dim index As Integer = segments.IndexOf("location/")
        Dim locationString As String = String.Empty
        ' For example, the path /callback/locationchanged/location/news gives segments /,
        ' callback/, locationchanged/, location/, news, so index 3 is found and news maps to News;
        ' a missing value gives Unkown.
        If index > 0 AndAlso segments.Count > index + 1 Then
            locationString = segments(index + 1).Replace("/", "")
        End If

        ' The match is case-sensitive, so Catalog with a capital letter falls to Unkown.
        Select Case locationString
            Case mLocationCatalog : Return AdeLocation.Catalog
            Case mLocationMyAccount : Return AdeLocation.MyAccount
            Case mLocationNews : Return AdeLocation.News
            Case mLocationStartPage : Return AdeLocation.StartPage
            Case mLocationUnkown : Return AdeLocation.Unkown
            Case Else : Return AdeLocation.Unkown
        End Select
    End Function

    ''' <summary>
    ''' Same mapping as the Uri overload for a value that was already extracted.
    ''' </summary>
    Public Shared Function GetLocationCallbackValue(locationString As String) As AdeLocation
        Select Case locationString
            Case mLocationCatalog : Return AdeLocation.Catalog
            Case mLocationMyAccount : Return AdeLocation.MyAccount
            Case mLocationNews : Return AdeLocation.News
            Case mLocationStartPage : Return AdeLocation.StartPage
            Case mLocationUnkown : Return AdeLocation.Unkown
            Case Else : Return AdeLocation.Unkown
        End Select
    End Function

    Public Shared Function GetExportSourceCallbackValue(exportSourceString As String) As AdeExportSource
        Select Case exportSourceString
            Case mExportSourceCurrent : Return AdeExportSource.Current
            Case mExportSourceMarked : Return AdeExportSource.Marked
            Case mExportSourceList : Return AdeExportSource.List
            Case mExportSourcePosition : Return AdeExportSource.Position
            ' Unrecognised or missing source names default to Current rather than failing.
            Case Else : Return AdeExportSource.Current
        End Select
    End Function

    Public Shared Function GetCallbackType(uri As Uri) As AdeCallbackType
        If uri Is Nothing Then
            Return AdeCallbackType.None
        End If

        ' Empty entries are removed, so for /v1/callback/export the parts are v1, callback,
        ' export; the first segment may hold anything.
        Dim parts As String() = uri.LocalPath.Split(New Char() {"/"c}, StringSplitOptions.RemoveEmptyEntries)
        If parts.Length < 3 Then
            Return AdeCallbackType.None
        ElseIf Not Object.Equals(parts(1), mCallbackIdentifier) Then
            Return AdeCallbackType.None
        ElseIf Object.Equals(parts(2), mCallbackExport) Then
            Return AdeCallbackType.Export
        ElseIf Object.Equals(parts(2), mCallbackDragStart) Then
            Return AdeCallbackType.DragStart
        ElseIf Object.Equals(parts(2), mCallbackLocationChanged) Then
            Return AdeCallbackType.LocationChanged
        Else
            Return AdeCallbackType.None
        End If
    End Function

    ''' <summary>
    ''' Matches a bare callback name, without the path prefix that the Uri overload expects.
    ''' </summary>
    Public Shared Function GetCallbackType(callbackString As String) As AdeCallbackType
        If String.IsNullOrEmpty(callbackString) Then
            Return AdeCallbackType.None
        ElseIf Object.Equals(callbackString, mCallbackExport) Then
            Return AdeCallbackType.Export
        ElseIf Object.Equals(callbackString, mCallbackDragStart) Then
            Return AdeCallbackType.DragStart
        ElseIf Object.Equals(callbackString, mCallbackLocationChanged) Then
            Return AdeCallbackType.LocationChanged
        Else
            Return AdeCallbackType.None
        End If
    End Function

    ''' <summary>
    ''' These helpers only create the exception; the caller throws it, so the stack trace starts at
    ''' the Throw statement.
    ''' </summary>
    Private Function CreateInvalidOperationException(message As String) As Exception
        Return New InvalidOperationException(message)
    End Function

    Private Function CreateArgumentOutOfRangeException(message As String) As Exception
        Return New ArgumentOutOfRangeException(message)
    End Function

    Private Function CreateArgumentException(message As String) As Exception
        Return New ArgumentException(message)
    End Function

End Class
