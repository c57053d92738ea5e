''' <summary>
''' Debug timing and a debug log file, switched on by Debug/DebugON in AldeTra.INI. IsDebugOn reads
''' that switch once and keeps it in nDebugOn12. When it is off, the stopwatches do nothing and
''' return 0, GetStringOfDuration returns "", and ProgDebugOut writes nothing. Each numbered
''' stopwatch is one module-wide instance, so a Start and an End pair by number, and a second Start
''' on the same number resets a timing that is still running.
''' </summary>
Public Module modDebugProg
    Private sDebugFile As String
    ''' <summary>
    ''' 0 means the switch has not been read yet.
    ''' </summary>
    Private nDebugOn12 As Integer  ' 1 = ON, 2 = OFF
    Private globalStopWatch1 As New Stopwatch()
    Private globalStopWatch2 As New Stopwatch()
    Private globalStopWatch3 As New Stopwatch()
    Private globalStopWatch4 As New Stopwatch()
    Public Sub StartStopWatch1()
        If IsDebugOn() = False Then Exit Sub
        globalStopWatch1.Reset()
        ' Start timing an event.
        globalStopWatch1.Start()
    End Sub
    ''' <summary>
    ''' Returns the milliseconds since the matching StartStopWatch1. When debugging is off, 0 is
    ''' returned and the watch is left untouched.
    ''' </summary>
    Public Function EndStopWatch1() As Long
        If IsDebugOn() = False Then Return 0
        ' Stop timing the event.
        globalStopWatch1.Stop()
        ' Elapsed time in milliseconds.
        Dim ElapsedTime As Long = globalStopWatch1.ElapsedMilliseconds
        Return ElapsedTime
    End Function
    Public Sub StartStopWatch2()
        If IsDebugOn() = False Then Exit Sub
        globalStopWatch2.Reset()
        ' Start timing an event.
        globalStopWatch2.Start()
    End Sub
    Public Function EndStopWatch2() As Long
        If IsDebugOn() = False Then Return 0
        ' Stop timing the event.
        globalStopWatch2.Stop()
        ' Elapsed time in milliseconds.
        Dim ElapsedTime As Long = globalStopWatch2.ElapsedMilliseconds
        Return ElapsedTime
    End Function
    Public Sub StartStopWatch3()
        If IsDebugOn() = False Then Exit Sub
        globalStopWatch3.Reset()
        ' Start timing an event.
        globalStopWatch3.Start()
    End Sub
    Public Function EndStopWatch3() As Long
        If IsDebugOn() = False Then Return 0
        ' Stop timing the event.
        globalStopWatch3.Stop()
        ' Elapsed time in milliseconds.
        Dim ElapsedTime As Long = globalStopWatch3.ElapsedMilliseconds
        Return ElapsedTime
    End Function
    Public Sub StartStopWatch4()
        If IsDebugOn() = False Then Exit Sub
        globalStopWatch4.Reset()
        ' Start timing an event.
        globalStopWatch4.Start()
    End Sub
    Public Function EndStopWatch4() As Long
        If IsDebugOn() = False Then Return 0
        ' Stop timing the event.
        globalStopWatch4.Stop()
        ' Elapsed time in milliseconds.
        Dim ElapsedTime As Long = globalStopWatch4.ElapsedMilliseconds
        Return ElapsedTime
    End Function
    Private Function ProgDebug() As Boolean
        Return IsDebugOn()
    End Function

    ''' <summary>
    ''' Divides by the unit factor, so 90000 with "min" gives "Zeit:   1.5 min" in the current
    ''' culture's number format. An unknown unit falls back to msec.
    ''' </summary>
    Public Function GetStringOfDuration(ByVal parMilliseconds As Long, Optional ByVal parEinheit As String = "msec") As String
        Dim retVal As String = ""
        If IsDebugOn() Then
            Dim sDur As String = "Zeit:   " & parMilliseconds.ToString & " msec"
            Dim sEinheit As String = parEinheit
            If sEinheit Is Nothing Then
                sEinheit = "msec"
            End If
            Dim nFactor As Integer = 1
            Select Case parEinheit
                Case "sec"
                    nFactor = 1000
                Case "min"
                    nFactor = 60000
                Case "hour"
                    nFactor = 3600000
                Case "day"
                    ' One day is 86,400,000 milliseconds.
                    nFactor = 3600000 * 24
                Case Else
                    sEinheit = "msec"
                    nFactor = 1
            End Select
            If nFactor <> 1 Then
                sDur = "Zeit:   " & (parMilliseconds / nFactor).ToString & " " & sEinheit
            End If
            retVal = sDur
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Appends the text to the debug file with a line break added if it is missing. parNew True
    ''' overwrites the file instead. Write errors are shown in a message box.
    ''' </summary>
    Public Sub ProgDebugOut(ByVal parText As String, Optional ByVal parNew As Boolean = False)
        If ProgDebug() Then
            Dim fileDebugOut As String = sGetDebugFile()
            If Not parText.EndsWith(vbNewLine) Then
                parText = parText & vbNewLine
            End If
            Try
                If parNew Then
                    My.Computer.FileSystem.WriteAllText(fileDebugOut, parText, False)
                Else
                    My.Computer.FileSystem.WriteAllText(fileDebugOut, parText, True)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Information, "ProgDebugOut")
            End Try

        End If
    End Sub

    ''' <summary>
    ''' The first check passes "FALSE" as the default, so a missing DebugON entry is written to the
    ''' INI as FALSE. "1", "-1" and "true" in any case switch debugging on.
    ''' </summary>
    Private Function IsDebugOn() As Boolean
        Dim db As Boolean = False
        If nDebugOn12 <> 0 Then
            If nDebugOn12 = 1 Then
                db = True
            Else
                db = False
            End If
        Else
            Dim tmp As String = Bechwin_Eintrag("Debug", "DebugON", "FALSE")
            If tmp = "1" Or
                tmp = "-1" Or
               tmp.ToUpper = "TRUE" Then
                db = True
                nDebugOn12 = 1
            Else
                db = False
                nDebugOn12 = 2
            End If
        End If
        Return db
    End Function
    ''' <summary>
    ''' The path is kept once it is found. It comes from Debug/SaveDebugIN, or it is bpDebug.txt in
    ''' the application directory. The empty default means no entry is written.
    ''' </summary>
    Private Function sGetDebugFile() As String
        If sDebugFile <> "" Then
            Return sDebugFile
        End If
        Dim fileDebugOut As String = ""
        fileDebugOut = Bechwin_Eintrag("Debug", "SaveDebugIN", "")
        If fileDebugOut = "" Then
            fileDebugOut = My.Application.Info.DirectoryPath
            If fileDebugOut.EndsWith("\") Then fileDebugOut = fileDebugOut.Substring(0, fileDebugOut.Length - 1)
            fileDebugOut = fileDebugOut & "\bpDebug.txt"
        End If
        sDebugFile = fileDebugOut
        Return fileDebugOut
    End Function
End Module
