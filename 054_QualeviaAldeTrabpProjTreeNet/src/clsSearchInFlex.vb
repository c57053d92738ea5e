Imports System.Timers
''' <summary>
''' Module used to search FlexGrid.
''' The module also stores the string used for the search in a Buffer property.
''' Buffer timeout: keep old value in buffer in case another call is made to SearchInFlex within ClearBufferAfterMilliseconds
''' (Then search string should be appended to old one)
''' </summary>
''' <remarks> 
'''    In the timer elapsed event handler, the buffer is cleared
''' </remarks>
Public Class clsSearchInFlex

    ' Private variables
    Private Shared mvarBuffer As String = ""
    ''' <summary>
    ''' When True, Search scans from the first non-fixed row; when False, it starts at the row below
    ''' the current one.
    ''' </summary>
    Private Shared mvarFromBeginning As Boolean = False
    ''' <summary>
    ''' Default of three seconds; it is read only when StartTimer first creates the timer.
    ''' </summary>
    Private Shared mvarClearBufferAfterMilliseconds As Double = 3000
    ''' <summary>
    ''' Search reads Row and Col from this grid without a Nothing check, so it must be assigned
    ''' before any search.
    ''' </summary>
    Private Shared mvarFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid

    ' Classes that will handle the timing
    Private Shared _TimerClearBuffer As System.Timers.Timer = Nothing        ' Clears buffer after x milliseconds after search

    ' Functions

    ' Set buffer to an empty string
    Public Shared Sub ClearBuffer()
        mvarBuffer = ""
    End Sub ' ClearBuffer

    ' Gets content of buffer as string
    Public Shared Property Buffer() As String
        Get
            Return mvarBuffer
        End Get

        Set(ByVal Value As String)
            mvarBuffer = Value
        End Set
    End Property ' Buffer

    ''' <summary>
    ''' Public Property FlexGrid() As C1.Win.C1FlexGrid.C1FlexGrid
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Property FlexGrid() As C1.Win.C1FlexGrid.C1FlexGrid
        Get
            Return mvarFlexGrid
        End Get

        Set(ByVal Value As C1.Win.C1FlexGrid.C1FlexGrid)
            mvarFlexGrid = Value
        End Set
    End Property

    Public Shared Property FromBeginning() As Boolean
        Get
            Return mvarFromBeginning
        End Get

        Set(ByVal Value As Boolean)
            mvarFromBeginning = Value
        End Set
    End Property

    ''' <summary>
    ''' Buffer will be cleared after parMilliseconds when typing has stopped
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    Public Shared Property ClearBufferAfterMilliseconds() As Double
        Get
            Return mvarClearBufferAfterMilliseconds
        End Get
        Set(ByVal value As Double)
            ' A new value takes effect only after EndTimer has disposed the timer and StartTimer
            ' creates it again.
            mvarClearBufferAfterMilliseconds = value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 if no result
    ''' </summary>
    ''' <param name="parForceNextSearch"></param>
    ''' <returns></returns>
    Public Shared Function Search(Optional ByVal parForceNextSearch As Boolean = False) As Integer
        ' Make copy of Buffer, and add * if starts with *
        Dim sStringToSearch As String = Buffer
        ' All state is shared, so every caller of this class works on one buffer, one grid and one
        ' timer.
        Dim MyFlexGrid As C1.Win.C1FlexGrid.C1FlexGrid = mvarFlexGrid

        If mvarFromBeginning Then
            ' Search from (Fixed)Rows.First

            ' Remove asterisk as first letter and set Search should contain
            If sStringToSearch.StartsWith("*") Then
                ' A leading asterisk switches to a case-insensitive contains match on the rest of
                ' the buffer.
                sStringToSearch = sStringToSearch.Substring(1)

                ' When search should contain, only change record if options is that search should NOT force search to next 
                If sStringToSearch.Length > 1 AndAlso Convert.ToString(MyFlexGrid(MyFlexGrid.Row, MyFlexGrid.Col)).ToUpper().Contains(sStringToSearch.ToUpper()) AndAlso Not parForceNextSearch Then
                    GoTo lExit
                End If

                ' Find the record which contains the searchstring
                For i As Integer = MyFlexGrid.Rows.Fixed To MyFlexGrid.Rows.Count - 1
                    If Convert.ToString(MyFlexGrid(i, MyFlexGrid.Col)).ToUpper().Contains(sStringToSearch.ToUpper()) Then
                        Return i
                    End If
                Next
            Else

                ' When search should begins with, only change record if options is that search should NOT force search to next 
                If sStringToSearch.Length > 1 AndAlso Convert.ToString(MyFlexGrid(MyFlexGrid.Row, MyFlexGrid.Col)).ToUpper().StartsWith(sStringToSearch.ToUpper()) AndAlso Not parForceNextSearch Then
                    GoTo lExit
                End If

                ' Find the record which starts with searchstring
                Return MyFlexGrid.FindRow(sStringToSearch, MyFlexGrid.Rows.Fixed, MyFlexGrid.Col, False, False, True)
            End If

            ' Reached only when the contains scan found no row, so the result is -1.
            GoTo lExit

        Else


            ' Search from current record

            ' Remove asterisk as first letter and set Search should contain
            If sStringToSearch.StartsWith("*") Then
                sStringToSearch = sStringToSearch.Substring(1)

                ' When search should contain, only change record if options is that search should NOT force search to next 
                If sStringToSearch.Length <= 1 OrElse Not Convert.ToString(MyFlexGrid(MyFlexGrid.Row, MyFlexGrid.Col)).ToUpper().Contains(sStringToSearch.ToUpper()) OrElse parForceNextSearch Then
                    ' Find the record which contains the searchstring
                    For i As Integer = MyFlexGrid.Row + 1 To MyFlexGrid.Rows.Count - 1
                        ' This scan stops at the last row and does not wrap, unlike the FindRow
                        ' calls.
                        If Convert.ToString(MyFlexGrid(i, MyFlexGrid.Col)).ToUpper().Contains(sStringToSearch.ToUpper()) Then
                            Return i
                        End If
                    Next
                End If
            Else

                ' When search should begins with, only change record if options is that search should NOT force search to next 
                If sStringToSearch.Length <= 1 OrElse Not Convert.ToString(MyFlexGrid(MyFlexGrid.Row, MyFlexGrid.Col)).ToUpper().StartsWith(sStringToSearch.ToUpper()) OrElse parForceNextSearch Then
                    ' On the last row there is no row below, so -1 is returned.
                    If MyFlexGrid.Row < MyFlexGrid.Rows.Count - 1 Then
                        ' Case-insensitive, not a full-cell match, wrapping past the last row;
                        ' FindRow gives -1 when nothing matches.
                        Return MyFlexGrid.FindRow(sStringToSearch, MyFlexGrid.Row + 1, MyFlexGrid.Col, False, False, True)
                    End If
                End If


            End If

' Every not-found path ends here with -1.
lExit:
            MyFlexGrid = Nothing
            Return -1
        End If
    End Function ' Search

    ' Starts timer
    Public Shared Sub StartTimer()
        ' If timer is not assigned yet then assign it and set interval and add event handler
        If _TimerClearBuffer Is Nothing Then
            ' The interval is fixed here; AutoReset is off, so the buffer is cleared once after
            ' the interval has passed since the last start.
            _TimerClearBuffer = New System.Timers.Timer(ClearBufferAfterMilliseconds)
            _TimerClearBuffer.AutoReset = False
            ' Elapsed is raised on a thread-pool thread, so the buffer is cleared outside the UI
            ' thread.
            AddHandler _TimerClearBuffer.Elapsed, AddressOf _TimerClearBuffer_Elapsed
            ' Microsoft.VisualBasic.Timer is not available in .net... https://msdn.microsoft.com/en-us/library/microsoft.visualbasic.timer.aspx 
            ' for vb6: https://msdn.microsoft.com/en-us/library/microsoft.visualbasic.timer%28v=vs.80%29.aspx 
        End If

        ' Restart the timer so the interval counts from this call
        _TimerClearBuffer.Stop()
        _TimerClearBuffer.Start()
    End Sub ' StartTimer

    ' Ends timer
    Public Shared Sub EndTimer()
        ' If timer is not nothing
        If Not _TimerClearBuffer Is Nothing Then
            ' Stop it
            _TimerClearBuffer.Enabled = False

            ' Remove the event handler
            RemoveHandler _TimerClearBuffer.Elapsed, AddressOf _TimerClearBuffer_Elapsed

            ' Release the resources
            _TimerClearBuffer.Dispose()

            ' Clear it to note that it does not exist
            _TimerClearBuffer = Nothing
        End If
    End Sub ' EndTimer

    ' Event raised after X milliseconds from last key pressed
    Private Shared Sub _TimerClearBuffer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        ' Clear the buffer
        Buffer = ""
    End Sub ' _TimerClearBuffer_Elapsed




End Class
