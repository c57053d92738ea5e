' Keeps one shared database connection behind the IDatabase interface and sends SQL to BPDBEngine.
' Instance creates the single wrapper on first use. OpenDbConnection closes any earlier
' connection, then stores the new connection and its database name in shared fields. The execute
' methods reuse that connection only when the requested database name matches the stored one.
' Otherwise the engine's by-name calls handle the request on their own.
Imports OleDbStandIn
Imports Qualevia.Allgemein.DB

Public Class DatabaseWrapper
    Implements IDatabase
    Private Shared _Instance As IDatabase
    Private Shared _Connection As OleDbConnection
    Private Shared _ConnectionVID As Integer
    Private Shared _ConnectionDbName As String

    ''' <summary>
    '''     Gibt die Instanz des Singletons zurück.
    ''' </summary>
    Public Shared ReadOnly Property Instance As IDatabase
        Get
            If _Instance Is Nothing Then
                _Instance = New DatabaseWrapper()
            End If
            Return _Instance
        End Get
    End Property

    Public Sub OpenDbConnection(DbName) Implements IDatabase.OpenDbConnection
        'vorherige Verbindung zu einer anderen Datenbank schließen
        Me.CloseDbConnection()

        _ConnectionDbName = DbName
        _Connection = BPDBEngine.getConnection(DbName, _ConnectionVID)
    End Sub

    Public Sub CloseDbConnection() Implements IDatabase.CloseDbConnection
        ' When IsDesignNET returns False, errors raised while closing are skipped. In the design
        ' environment they surface instead.
        If Not IsDesignNET() Then
            On Error Resume Next 'Das Projekt wird ohne die Schließung beendet
        End If

        If _Connection IsNot Nothing Then
            If _Connection.State = ConnectionState.Open Then
                _Connection.Close()
            End If
            ' Clearing the field makes both execute methods fall back to the engine's by-name
            ' calls.
            _Connection = Nothing
        End If
    End Sub

    Private Sub ExecuteNonSelectSQL(DbName As String, SQL As String) Implements IDatabase.ExecuteNonSelectSQL
        ' A stored connection that is no longer open is not reused for non-select statements; the
        ' call goes through SetUpNonSELECT by name instead.
        If _Connection IsNot Nothing AndAlso _ConnectionDbName = DbName Then
            If _Connection.State = ConnectionState.Open Then
                BPDBEngine.SetUpNonSELECTWithConn(_Connection, SQL, _ConnectionVID)
            Else
                BPDBEngine.SetUpNonSELECT(DbName, SQL)
            End If
        Else
            BPDBEngine.SetUpNonSELECT(DbName, SQL)
        End If
    End Sub

    Private Function ExecuteSelectSQL(DbName As String, SQL As String) As List(Of Hashtable) Implements IDatabase.ExecuteSelectSQL
        Dim result As List(Of Hashtable)
        If _Connection IsNot Nothing AndAlso _ConnectionDbName = DbName Then
            result = BPDBEngine.SetUpSELECTWithConn(_Connection, SQL, _ConnectionVID)
        Else
            result = BPDBEngine.SetUpSELECT(DbName, SQL)
        End If
        Return result
    End Function
End Class
