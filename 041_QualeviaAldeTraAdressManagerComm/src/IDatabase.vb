' Contract for running select and non-select SQL by database name and for managing one open
' connection.
Imports OleDbStandIn

Public Interface IDatabase
    Function ExecuteSelectSQL(ByVal DbName As String, ByVal SQL As String) As List(Of Hashtable)
    Sub ExecuteNonSelectSQL(ByVal DbName As String, ByVal SQL As String)
    Sub OpenDbConnection(ByVal DbName)
    Sub CloseDbConnection()
End Interface
