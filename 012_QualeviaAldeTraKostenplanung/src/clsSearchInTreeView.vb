' Finds a node in a shared TreeView whose text matches a typed search buffer and returns that
' node's Name. Callers set TreeView and Buffer first and may set FromBeginning; Search then walks
' the visible nodes. StartTimer adds a repeating timer that empties Buffer, so the typed text
' expires after ClearBufferAfterMilliseconds. EndTimer stops and releases that timer. All state is
' Shared, so there is one buffer and one tree for the whole program.
Imports System
Public Class clsSearchInTreeView

    Private Shared mvarTreeView As System.Windows.Forms.TreeView

    Private Shared mvarBuffer As String = ""

    Private Shared mvarFromBeginning As Boolean = False

    Private Shared mvarClearBufferAfterMilliseconds As Double = 3000

    ''' <summary>
    ''' Stays Nothing until StartTimer creates it, and EndTimer sets it back to Nothing.
    ''' </summary>
    Private Shared _TimerClearBuffer As Timers.Timer = Nothing

    Public Shared Sub ClearBuffer()

        mvarBuffer = ""

    End Sub

    Public Shared Property Buffer() As String
        Get
            Buffer = mvarBuffer
        End Get
        Set(ByVal Value As String)
            ' Setting the buffer does not restart the timer, so the buffer is emptied on each
            ' timer tick no matter when the last key was typed.
            mvarBuffer = Value
        End Set
    End Property

    Public Shared Property TreeView() As System.Windows.Forms.TreeView
        Get
            TreeView = mvarTreeView
        End Get
        Set(ByVal Value As System.Windows.Forms.TreeView)
            mvarTreeView = Value
        End Set
    End Property

    ''' <summary>
    ''' Wenn true, wird die Suche immer ab dem Anfang der Liste begonnen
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
    ''' If FromBeginning = false: Start search with the currently selected node
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function Search() As String

        ' The result is the matching node's Name, or "" when nothing matches or the tree has no
        ' nodes.
        Dim lBuffer As String
        Dim objTree As TreeView
        Dim objNode As TreeNode
        Dim objCurrentNode As TreeNode
        Dim strKey As String
        Dim strBuffer As String
        Dim blnTestStart As Boolean = False

        lBuffer = Buffer
        ' strBuffer keeps the raw input and lBuffer receives the pattern, with a leading "*"
        ' removed when there is one.
        strBuffer = lBuffer

        strKey = ""
        objNode = Nothing

        objTree = mvarTreeView
        With objTree

            ' Start search with the first node?
            If mvarFromBeginning Then
                ' On an empty tree objNode stays Nothing, so no search runs.
                If .Nodes.Count > 0 Then
                    objNode = .Nodes(0)
                    ' blnTestStart makes the first node itself a candidate instead of starting
                    ' after it.
                    blnTestStart = True
                End If
            Else
                ' Search from currently selected node

                If Not .SelectedNode Is Nothing Then
                    objNode = .SelectedNode
                Else
                    If .Nodes.Count > 0 Then
                        objNode = .Nodes(0)
                        blnTestStart = True
                    End If
                End If
            End If

            If Not objNode Is Nothing Then

                ' When starting from the selected node, the search begins after it, so the selected
                ' node itself is never tested and repeated calls step on to the next match.
                objCurrentNode = objNode.NextVisibleNode

                ' If the selected node is the last visible one, current equals objNode, the loop
                ' condition is false at once, and the result is "".
                If objCurrentNode Is Nothing OrElse blnTestStart Then
                    objCurrentNode = objNode
                End If

                ' blnTestStart is never reset and the walk only moves forward, so the loop ends on
                ' a match or after the last visible node. It never wraps back to the top.
                Do While blnTestStart OrElse Not objCurrentNode Is objNode

                    ' A "*" prefix switches to substring matching: "*Miete" matches "Nebenkosten
                    ' Miete".
                    If strBuffer.StartsWith("*") Then
                        lBuffer = strBuffer.Substring(1)
                        If objCurrentNode.Text.Contains(lBuffer) Then
                            strKey = objCurrentNode.Name
                            Exit Do
                        End If
                    Else
                        lBuffer = strBuffer
                        ' This match is case-sensitive, and an empty buffer matches the first node
                        ' tested.
                        If objCurrentNode.Text.StartsWith(lBuffer) Then
                            strKey = objCurrentNode.Name
                            Exit Do
                        End If
                    End If


                    ' NextVisibleNode skips the children of collapsed nodes, so those children are
                    ' never searched.
                    objCurrentNode = objCurrentNode.NextVisibleNode
                    If objCurrentNode Is Nothing Then Exit Do
                Loop
            End If
        End With

        Search = strKey

    End Function

    Public Shared Sub StartTimer()

        If _TimerClearBuffer Is Nothing Then
            ' The interval is read only here; changing ClearBufferAfterMilliseconds later takes
            ' effect only after EndTimer and StartTimer.
            _TimerClearBuffer = New Timers.Timer(ClearBufferAfterMilliseconds)
            AddHandler _TimerClearBuffer.Elapsed, AddressOf _TimerClearBuffer_Elapsed
        End If
        ' AutoReset keeps its default of true, so Elapsed fires again after every interval until
        ' the timer is disabled.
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
        ' No SynchronizingObject is set, so this runs on a thread-pool thread.
        Buffer = ""

    End Sub

End Class
