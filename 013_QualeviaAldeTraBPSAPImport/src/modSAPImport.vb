''' <summary>
''' Module with a single public shared string field named test and no methods.
''' </summary>
Module modSAPimport
    Public test As String
End Module
