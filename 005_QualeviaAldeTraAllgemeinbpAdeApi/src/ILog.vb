''' <summary>
''' The log the API classes write to (Logger is the one implementation).
''' </summary>
Public Interface ILog
    Sub Debug(ByVal message As Object)
    Sub DebugFormat(ByVal format As String, ByVal ParamArray args() As Object)
    Sub Info(ByVal message As Object)
    Sub InfoFormat(ByVal format As String, ByVal ParamArray args() As Object)
    Sub [Error](ByVal message As Object)
    Sub ErrorFormat(ByVal format As String, ByVal ParamArray args() As Object)
End Interface
