' Runs a type-ahead search over one TreeView held in shared fields: a caller sets TreeView, fills
' Buffer and calls Search, which returns the Name of the next matching visible node. StartTimer
' creates a System.Timers.Timer that empties Buffer each time ClearBufferAfterMilliseconds passes,
' and EndTimer disposes it. All state is Shared, so every caller in the process works on the same
' tree, buffer and timer.
Imports System.Timers

Public Class clsSearchInTreeView
    Private Shared mvarTreeView As TreeView
    Private Shared mvarBuffer As String = ""
    Private Shared mvarFromBeginning As Boolean = False
    ''' <summary>
    ''' Read only when StartTimer creates the timer. A later change takes effect only after EndTimer
    ''' followed by a new StartTimer.
    ''' </summary>
    Private Shared mvarClearBufferAfterMilliseconds As Double = 3000

    Private Shared _TimerClearBuffer As System.Timers.Timer = Nothing

    Public Shared Sub ClearBuffer()
        mvarBuffer = ""
    End Sub

    Public Shared Property Buffer() As String
        Get
            Buffer = mvarBuffer
        End Get
        Set(ByVal Value As String)
            mvarBuffer = Value
        End Set
    End Property

    Public Shared Property TreeView() As TreeView
        Get
            TreeView = mvarTreeView
        End Get
        Set(ByVal Value As TreeView)
            mvarTreeView = Value
        End Set
    End Property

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
    ''' TreeView must be set before this is called. Returns "" when the tree is empty or nothing
    ''' matches.
    ''' </summary>
    Public Shared Function Search() As String
        Dim myBuffer As String = Buffer
        Dim myStr As String = ""
        Dim myNode As TreeNode = Nothing
        Dim myTreeView As TreeView = mvarTreeView
        If mvarFromBeginning Then
            '--- Erster gefilterter Eintrag:
            If myTreeView.Nodes.Count > 0 Then myNode = myTreeView.Nodes(0)
        Else
            '--- Ab selektiertem Eintrag:
            If myTreeView.SelectedNode IsNot Nothing Then
                myNode = myTreeView.SelectedNode
            Else
                '--- Erster gefilterter Eintrag:
                If myTreeView.Nodes.Count > 0 Then myNode = myTreeView.Nodes(0)
            End If
        End If
        If myNode IsNot Nothing Then
            Dim myNodeVis As TreeNode = myNode.NextVisibleNode
            ' The first node is tested itself when the search starts there; a selected start node
            ' is not. If no visible node follows the selected node, the loop never runs.
            Dim myTestStart As Boolean = mvarFromBeginning OrElse myTreeView.SelectedNode Is Nothing
            If myNodeVis Is Nothing OrElse myTestStart Then myNodeVis = myNode
            Dim mySearchText As String = Buffer
            ' The walk follows NextVisibleNode, so collapsed children are skipped, and it stops at
            ' the last visible node without wrapping. With visible nodes A, B, C and B selected,
            ' only C is tested.
            Do While myTestStart OrElse myNodeVis IsNot myNode
                ' A leading * matches anywhere in the node text; otherwise the text must start
                ' with the buffer. Both tests are case-sensitive, and an empty buffer or a lone *
                ' matches the first node tested.
                If mySearchText.StartsWith("*") Then
                    '--- Suchen im Text:
                    myBuffer = mySearchText.Substring(1)
                    If myNodeVis.Text.Contains(myBuffer) Then
                        myStr = myNodeVis.Name
                        Exit Do
                    End If
                Else
                    '--- Normales suchen:
                    myBuffer = mySearchText
                    If myNodeVis.Text.StartsWith(myBuffer) Then
                        myStr = myNodeVis.Name
                        Exit Do
                    End If
                End If
                myNodeVis = myNodeVis.NextVisibleNode
                If myNodeVis Is Nothing Then Exit Do
            Loop
        End If
        Return myStr
    End Function

    Public Shared Sub StartTimer()
        ' The timer is created once, with the interval current at that moment. Later calls only
        ' enable it, and it keeps firing at that interval while enabled.
        If _TimerClearBuffer Is Nothing Then
            _TimerClearBuffer = New System.Timers.Timer(ClearBufferAfterMilliseconds)
            AddHandler _TimerClearBuffer.Elapsed, AddressOf _TimerClearBuffer_Elapsed
        End If
        _TimerClearBuffer.Enabled = True
    End Sub

    Public Shared Sub EndTimer()
        If _TimerClearBuffer IsNot Nothing Then
            _TimerClearBuffer.Enabled = False
            RemoveHandler _TimerClearBuffer.Elapsed, AddressOf _TimerClearBuffer_Elapsed
            _TimerClearBuffer.Dispose()
            _TimerClearBuffer = Nothing
        End If
    End Sub

    ''' <summary>
    ''' No SynchronizingObject is set, so Elapsed runs on a thread-pool thread and Buffer is cleared
    ''' off the UI thread.
    ''' </summary>
    Private Shared Sub _TimerClearBuffer_Elapsed(sender As Object, e As ElapsedEventArgs)
        Buffer = ""
    End Sub

End Class
