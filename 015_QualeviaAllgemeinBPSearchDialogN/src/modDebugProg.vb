''' <summary>
''' Provides debug helpers switched by the DebugON key of group [Debug] in AldeTra.INI, which is
''' read once and cached in nDebugOn12. Four independent stopwatches time code sections,
''' GetStringOfDuration formats a measured time, and ProgDebugOut writes lines to a debug file. With
''' debugging off, the stopwatches do nothing, the End functions return 0, GetStringOfDuration
''' returns "" and ProgDebugOut writes nothing.
''' </summary>
Public Module modDebugProg
    Private globalStopWatch1 As New Stopwatch
    Private globalStopWatch2 As New Stopwatch
    Private globalStopWatch3 As New Stopwatch
    Private globalStopWatch4 As New Stopwatch


    Sub StartStopWatch1()
        If IsDebugOn() Then
            globalStopWatch1.Reset()
            globalStopWatch1.Start()
        End If
    End Sub
    ''' <summary>
    ''' Returns the milliseconds since the matching Start call; the other three pairs work the same
    ''' way. Without a prior Start the value is 0. A second End returns the same value because the
    ''' watch is already stopped.
    ''' </summary>
    Function EndStopWatch1() As Long
        If Not IsDebugOn() Then Return 0
        globalStopWatch1.Stop()
        Return globalStopWatch1.ElapsedMilliseconds
    End Function

    Sub StartStopWatch2()
        If IsDebugOn() Then
            globalStopWatch2.Reset()
            globalStopWatch2.Start()
        End If
    End Sub
    Function EndStopWatch2() As Long
        If Not IsDebugOn() Then Return 0
        globalStopWatch2.Stop()
        Return globalStopWatch2.ElapsedMilliseconds
    End Function

    Sub StartStopWatch3()
        If IsDebugOn() Then
            globalStopWatch3.Reset()
            globalStopWatch3.Start()
        End If
    End Sub
    Function EndStopWatch3() As Long
        If Not IsDebugOn() Then Return 0
        globalStopWatch3.Stop()
        Return globalStopWatch3.ElapsedMilliseconds
    End Function


    Sub StartStopWatch4()
        If IsDebugOn() Then
            globalStopWatch4.Reset()
            globalStopWatch4.Start()
        End If
    End Sub
    Function EndStopWatch4() As Long
        If Not IsDebugOn() Then Return 0
        globalStopWatch4.Stop()
        Return globalStopWatch4.ElapsedMilliseconds
    End Function

    Private Function ProgDebug() As Boolean
        ProgDebug = IsDebugOn()
    End Function

    ''' <summary>
    ''' The time is divided by the unit size, e.g. 90000 with "min" gives 1.5 min, printed with the
    ''' current culture's decimal separator. An unknown or missing unit gives the plain msec text.
    ''' </summary>
    Function GetStringOfDuration(ByVal parMilliseconds As Long, Optional ByVal parEinheit As String = "msec") As String
        Dim myText As String = ""
        If IsDebugOn() Then
            myText = "Zeit:   " & parMilliseconds.ToString & " msec"
            Dim myEinheit As String = parEinheit
            If myEinheit Is Nothing Then myEinheit = "msec"
            Dim myMultiplikator As Integer = 1
            Select Case parEinheit
                Case "sec" : myMultiplikator = 1000
                Case "min" : myMultiplikator = 1000 * 60
                Case "hour" : myMultiplikator = 1000 * 60 * 60
                Case "day" : myMultiplikator = 1000 * 60 * 60 * 24
                Case Else
                    myEinheit = "msec"
                    myMultiplikator = 1
            End Select
            If myMultiplikator <> 1 Then myText = "Zeit:   " & (parMilliseconds / myMultiplikator).ToString & " " & myEinheit
        End If
        Return myText
    End Function

    ''' <summary>
    ''' A line break is added if missing. parNew True replaces the file; otherwise the text is
    ''' appended. A failed write only shows a message.
    ''' </summary>
    Sub ProgDebugOut(ByVal parText As String, Optional ByVal parNew As Boolean = False)
        If ProgDebug() Then
            Dim sDebugFile As String = sGetDebugFile()
            If Not parText.EndsWith(vbCrLf) Then parText = parText & vbCrLf
            Try
                If parNew Then My.Computer.FileSystem.WriteAllText(sDebugFile, parText, False) Else My.Computer.FileSystem.WriteAllText(sDebugFile, parText, True)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "ProgDebugOut")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' 0 means not read yet, 1 means on, 2 means off.
    ''' </summary>
    Private nDebugOn12 As Integer
    Private Function IsDebugOn() As Boolean
        IsDebugOn = False
        If nDebugOn12 = 0 Then
            ' "1", "-1" or "TRUE" in any case turn debugging on. A missing key returns the default
            ' FALSE, which Bechwin_Eintrag also writes into the INI.
            Dim sDebug As String = Bechwin_Eintrag("Debug", "DebugON", "FALSE") 'EX Eintrag : DebugOn=1 im INI Datei unter Gruppe [Debug].
            If sDebug = "1" Or sDebug = "-1" Or sDebug.ToUpper = "TRUE" Then
                IsDebugOn = True : nDebugOn12 = 1
            Else
                IsDebugOn = False : nDebugOn12 = 2
            End If
        ElseIf nDebugOn12 = 1 Then
            IsDebugOn = True
        Else
            IsDebugOn = False
        End If
    End Function

    Private sDebugFile As String
    Private Function sGetDebugFile() As String
        ' The path is worked out only once. SaveDebugIN takes precedence; otherwise bpDebug.txt in
        ' the application folder is used.
        If sDebugFile <> "" Then sGetDebugFile = sDebugFile : Exit Function
        Dim sh As String = Bechwin_Eintrag("Debug", "SaveDebugIN", "") 'EX Eintrag: SaveDebugIN=C:\Temp\bpDebug.txt im INI Datei unter Gruppe [Debug].
        If sh = "" Then
            sh = My.Application.Info.DirectoryPath
            If sh.EndsWith("\") Then
                sh = sh.Substring(0, sh.Length - 1)
            End If
            sh = sh + "\bpDebug.txt"
        End If
        sDebugFile = sh : sGetDebugFile = sh
    End Function

End Module
