' Holds the address records for a list of IDs and moves a cursor over them like a record
' navigator. CreateAdressList loads the rows and puts the cursor on the first one. The
' Is...Allowed functions say which moves would change the cursor, and the Set... methods make
' those moves. GetField reads a column of the current row, so its result follows the last load and
' the last move.
Imports Qualevia.Allgemein.Base

Friend Class ClassAdressList
    Dim _AdressList As List(Of Hashtable)
    Dim _CurrentIndex As Integer
    Dim _DBName As String
    Public Sub New()
        _AdressList = New List(Of Hashtable)
        _CurrentIndex = 0
        Dim tempADR As New cBaseADR()
        ' The database name comes from a new cBaseADR, so queries go to the address table's
        ' database unless DBName is set before loading.
        _DBName = tempADR.FullDatabaseName
    End Sub
    Public ReadOnly Property Count() As Integer
        Get
            Return _AdressList.Count
        End Get
    End Property
    Public Property DBName As String
        Get
            Return _DBName
        End Get
        Set(value As String)
            _DBName = value
        End Set
    End Property

    Public Sub CreateAdressList(ByVal sAdressen As String)

        Dim sSql As String
        Dim sWhere As String

        If sAdressen <> "" Then
            _AdressList = New List(Of Hashtable)
            Dim idList As New List(Of String)
            ' IDs are separated by Chr(158). Each piece is trimmed and kept only if it parses as a
            ' Long, then written back from the parsed number, so the IN list holds only digits: "
            ' 12" and "x" give "12".
            For Each sId As String In Split(sAdressen, Chr(158))
                Dim lId As Long
                If Long.TryParse(Trim(sId), lId) Then idList.Add(lId.ToString())
            Next
            sWhere = String.Join(",", idList)
            ' If no piece was numeric, no query runs and the list stays empty.
            If sWhere <> "" Then
                sSql = "SELECT * from ADR LEFT JOIN SB ON ADR.Akt_SB_ID = SB.SB_ID  where ADR.ID in (" & sWhere & ")"
                _AdressList = Qualevia.Allgemein.DB.BPDBEngine.SetUpSELECT(_DBName, sSql)
            End If
            _CurrentIndex = 0
        Else
            _AdressList = New List(Of Hashtable)
        End If

    End Sub
    Public Function IsNextAllowed() As Boolean
        ' With 3 rows, index 1 gives 3 > 2, which is True; index 2 gives False.
        If _AdressList.Count > (_CurrentIndex + 1) Then
            Return True
        End If
        Return False
    End Function
    Public Function IsPrevAllowed() As Boolean
        If _CurrentIndex > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function IsFirstAllowed() As Boolean
        If _AdressList.Count >= 1 And _CurrentIndex > 0 Then
            Return True
        End If
        Return False
    End Function

    Public Function IsLastAllowed() As Boolean
        If _AdressList.Count > (_CurrentIndex + 1) Then
            Return True
        End If
        Return False
    End Function
    Public Sub SetFirst()
        If _AdressList.Count > 0 Then
            _CurrentIndex = 0
        End If
    End Sub
    Public Sub SetNext()

        If _AdressList.Count > (_CurrentIndex + 1) Then
            _CurrentIndex += 1
        End If
    End Sub
    Public Sub SetPrevious()
        If _CurrentIndex > 0 Then
            _CurrentIndex -= 1
        End If
    End Sub
    Public Sub SetLast()
        ' The cursor jumps only when it is not already on the last row, which matches the
        ' IsLastAllowed check.
        If _AdressList.Count > (_CurrentIndex + 1) Then
            _CurrentIndex = _AdressList.Count - 1
        End If
    End Sub

    Public Function GetField(ByVal sFieldName As String) As Object
        Dim sContent As String = ""
        If _AdressList.Count > 0 Then
            ' Keys are looked up in upper case, so GetField("name") reads "NAME". An empty list or
            ' a missing column returns an empty string, and any value found comes back in its
            ' string form.
            If _AdressList(_CurrentIndex).Contains(UCase(sFieldName)) Then
                sContent = Convert.ToString(_AdressList(_CurrentIndex).Item(UCase(sFieldName)))
            End If
        End If
        Return sContent
    End Function
End Class
