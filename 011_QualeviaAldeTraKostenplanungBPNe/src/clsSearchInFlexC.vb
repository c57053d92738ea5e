''' <summary>
''' Static type-ahead search in the current column of one FlexGrid. All state is shared, so there is
''' one grid, buffer and timer for all callers.
''' </summary>
Public Class clsSearchInFlexC

    Private Shared mvarFlexGridClassic As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic

    Private Shared mvarBuffer As String = ""

    Private Shared mvarFromBeginning As Boolean = False

    Private Shared mvarClearBufferAfterMilliseconds As Double = 3000

    Private Shared _TimerClearBuffer As Timers.Timer = Nothing

    ''' <summary>
    ''' Clear the search buffer
    ''' </summary>
    Public Shared Sub ClearBuffer()

        mvarBuffer = ""

    End Sub

    ''' <summary>
    ''' Currently used buffer to search for text entries
    ''' </summary>
    Public Shared Property Buffer() As String
        Get
            Buffer = mvarBuffer
        End Get
        Set(ByVal Value As String)
            mvarBuffer = Value
            ' Each key starts the interval anew, so the buffer is cleared only once typing has paused.
            If Value <> "" AndAlso _TimerClearBuffer IsNot Nothing Then _TimerClearBuffer.Stop() : _TimerClearBuffer.Start()
        End Set
    End Property

    Public Shared Property FlexGridClassic() As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic
        Get
            FlexGridClassic = mvarFlexGridClassic
        End Get
        Set(ByVal Value As C1.Win.C1FlexGrid.Classic.C1FlexGridClassic)
            mvarFlexGridClassic = Value
        End Set
    End Property

    ''' <summary>
    ''' If true, always start the search from the beginning
    ''' </summary>
    Public Shared Property FromBeginning() As Boolean
        Get
            FromBeginning = mvarFromBeginning
        End Get
        Set(ByVal Value As Boolean)
            mvarFromBeginning = Value
        End Set
    End Property

    Public Shared Property ClearBufferAfterMilliseconds() As Double
        Get
            ClearBufferAfterMilliseconds = mvarClearBufferAfterMilliseconds
        End Get
        Set(ByVal Value As Double)
            mvarClearBufferAfterMilliseconds = Value
        End Set
    End Property

    ''' <summary>
    ''' Start search with the row after the currently selected row.
    ''' If FromBeginning = true start with the first non-fixed row
    ''' </summary>
    ''' <returns>Row index or -1 if not found</returns>
    ''' <remarks>If the contents of the selected cell start with the Buffer content, no search is done and -1 is returned, unless parForceNextSearch</remarks>
    Public Shared Function Search(Optional ByVal parForceNextSearch As Boolean = False) As Integer
        Dim sBuffer As String = Buffer
        With mvarFlexGridClassic

            ' If the current cell already starts with a buffer of two or more characters, the row
            ' is kept and -1 tells the caller not to move. A single character always searches on,
            ' so pressing the same key again steps to the next entry.
            If sBuffer.Length > 1 AndAlso Convert.ToString(.Item(.Row, .Col)).ToUpper.StartsWith(sBuffer.ToUpper) AndAlso Not parForceNextSearch Then
                Search = -1

            ElseIf mvarFromBeginning Then
                ' FixedRows is the first data row, so header rows are never matched. The search is
                ' case-insensitive and not a full-cell match.
                Search = .FindRow(sBuffer, .FixedRows, .Col, False, False)

            ' The search runs only downward from the next row. On the last row nothing is searched
            ' and -1 is returned.
            ElseIf .Row < .Rows - 1 Then
                Search = .FindRow(sBuffer, .Row + 1, .Col, False, False)

            Else
                Search = -1

            End If

        End With
    End Function

    Public Shared Sub StartTimer()

        If _TimerClearBuffer Is Nothing Then
            ' The interval is read only here, and it must be greater than zero.
            _TimerClearBuffer = New Timers.Timer(ClearBufferAfterMilliseconds)
            AddHandler _TimerClearBuffer.Elapsed, AddressOf _TimerClearBuffer_Elapsed
        End If
        _TimerClearBuffer.Enabled = True
    End Sub

    Public Shared Sub EndTimer()
        If Not _TimerClearBuffer Is Nothing Then
            _TimerClearBuffer.Enabled = False
            RemoveHandler _TimerClearBuffer.Elapsed, AddressOf _TimerClearBuffer_Elapsed
            _TimerClearBuffer.Dispose()
            _TimerClearBuffer = Nothing
        End If
    End Sub

    Private Shared Sub _TimerClearBuffer_Elapsed(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs)
        Buffer = ""

    End Sub

End Class
