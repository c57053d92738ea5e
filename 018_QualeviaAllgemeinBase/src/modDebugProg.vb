''' <summary>
''' Provides debug-only diagnostics: four independent stopwatches, a duration formatter, and
''' appending text to a log file. Every function checks a debug flag that is read once from the
''' Bechwin_Eintrag entry "Debug"/"DebugON" and cached in nDebugOn12. The log path is read once from
''' "SaveDebugIN" and cached, defaulting to bpDebug.txt in the application directory. Each
''' StartStopWatchN must run before its EndStopWatchN; when debug is off, both do nothing and the
''' End call returns 0.
''' </summary>
Public Module modDebugProg
    Private sDebugFile As String
    ''' <summary>
    ''' 0 means not yet read, 1 means debug on, 2 means debug off.
    ''' </summary>
    Private nDebugOn12 As Integer
    Private globalStopWatch1 As New Stopwatch
    Private globalStopWatch2 As New Stopwatch
    Private globalStopWatch3 As New Stopwatch
    Private globalStopWatch4 As New Stopwatch

    Public Sub StartStopWatch1()
        If IsDebugOn() = True Then
            Call globalStopWatch1.Reset()
            Call globalStopWatch1.Start()
        End If
    End Sub
    ''' <summary>
    ''' Returns milliseconds since the matching Start; calling it again without a new Start returns
    ''' the same value.
    ''' </summary>
    Public Function EndStopWatch1() As Long
        If IsDebugOn() = False Then
            EndStopWatch1 = 0
            Exit Function
        End If
        Call globalStopWatch1.Stop()
        EndStopWatch1 = globalStopWatch1.ElapsedMilliseconds
    End Function
    Public Sub StartStopWatch2()
        If IsDebugOn() = True Then
            Call globalStopWatch2.Reset()
            Call globalStopWatch2.Start()
        End If
    End Sub
    Public Function EndStopWatch2() As Long
        If IsDebugOn() = False Then
            EndStopWatch2 = 0
            Exit Function
        End If
        Call globalStopWatch2.Stop()
        EndStopWatch2 = globalStopWatch2.ElapsedMilliseconds
    End Function
    Public Sub StartStopWatch3()
        If IsDebugOn() = True Then
            Call globalStopWatch3.Reset()
            Call globalStopWatch3.Start()
        End If
    End Sub
    Public Function EndStopWatch3() As Long
        If IsDebugOn() = False Then
            EndStopWatch3 = 0
            Exit Function
        End If
        Call globalStopWatch3.Stop()
        EndStopWatch3 = globalStopWatch3.ElapsedMilliseconds
    End Function
    Public Sub StartStopWatch4()
        If IsDebugOn() = True Then
            Call globalStopWatch4.Reset()
            Call globalStopWatch4.Start()
        End If
    End Sub
    Public Function EndStopWatch4() As Long
        If IsDebugOn() = False Then
            EndStopWatch4 = 0
            Exit Function
        End If
        Call globalStopWatch4.Stop()
        EndStopWatch4 = globalStopWatch4.ElapsedMilliseconds
    End Function
    Private Function ProgDebug() As Boolean
        ProgDebug = IsDebugOn()
    End Function
    ''' <summary>
    ''' Returns "" when debug is off. For example, 90000 with "min" gives 90000 / 60000 = 1.5, shown
    ''' as "Zeit:   1.5 min"; an unknown unit or Nothing falls back to msec.
    ''' </summary>
    Public Function GetStringOfDuration(parMilliseconds As Long, Optional parEinheit As String = "msec") As String
        Dim sText = ""
        If IsDebugOn() = True Then
            sText = "Zeit:   " & parMilliseconds.ToString & " msec"
            Dim sEinheit As String = parEinheit
            If sEinheit Is Nothing Then sEinheit = "msec"
            Dim nDivisor As Integer = 1
            Select Case parEinheit
                Case "sec"
                    nDivisor = 1000
                Case "min"
                    nDivisor = 1000 * 60
                Case "hour"
                    nDivisor = 1000 * 60 * 60
                Case "day"
                    nDivisor = 1000 * 60 * 60 * 24
                Case Else
                    sEinheit = "msec"
                    nDivisor = 1
            End Select
            If nDivisor <> 1 Then
                sText = "Zeit:   " & (parMilliseconds / nDivisor).ToString & " " & sEinheit
            End If
        End If
        GetStringOfDuration = sText
    End Function
    ''' <summary>
    ''' A missing line ending is appended. parNew True overwrites the file; otherwise text is
    ''' appended. Write errors are shown in a message box and not rethrown.
    ''' </summary>
    Public Sub ProgDebugOut(parText As String, Optional parNew As Boolean = False)
        If ProgDebug() Then
            Dim sFile As String = sGetDebugFile()
            If parText.EndsWith(vbCrLf) = False Then
                parText = parText & vbCrLf
            End If
            Try
                If parNew Then
                    My.Computer.FileSystem.WriteAllText(sFile, parText, False)
                Else
                    My.Computer.FileSystem.WriteAllText(sFile, parText, True)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, vbInformation, "ProgDebugOut")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The setting counts as on for "1", "-1" or "TRUE" in any case; the result is cached, so later
    ''' changes to the setting are not seen.
    ''' </summary>
    Private Function IsDebugOn() As Boolean
        IsDebugOn = False
        If nDebugOn12 <> 0 Then
            If nDebugOn12 = 1 Then IsDebugOn = True
            If nDebugOn12 <> 1 Then IsDebugOn = False
            Exit Function
        End If
        Dim sRet As String = Bechwin_Eintrag("Debug", "DebugON", "FALSE")
        If sRet = "1" Or sRet = "-1" Or sRet.ToUpper = "TRUE" Then
            IsDebugOn = True
            nDebugOn12 = 1
        Else
            IsDebugOn = False
            nDebugOn12 = 2
        End If

    End Function
    Private Function sGetDebugFile() As String
        If modDebugProg.sDebugFile <> "" Then
            sGetDebugFile = modDebugProg.sDebugFile
            Exit Function
        End If
        Dim sDebugFile As String = ""
        sDebugFile = Bechwin_Eintrag("Debug", "SaveDebugIN", "")
        If sDebugFile = "" Then
            sDebugFile = My.Application.Info.DirectoryPath
            ' A trailing backslash is removed so that exactly one separator comes before the file
            ' name.
            If sDebugFile.EndsWith("\") Then sDebugFile = sDebugFile.Substring(0, sDebugFile.Length - 1)
            sDebugFile = sDebugFile & "\bpDebug.txt"
        End If
        modDebugProg.sDebugFile = sDebugFile
        sGetDebugFile = sDebugFile
    End Function

End Module
