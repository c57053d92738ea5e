''' <summary>
''' Exposes translation helpers as module-level functions that all forward to one shared clsLanguage
''' instance kept for the module's lifetime; DestroyTranslateServer asks that instance to release
''' its VB6 translate server.
''' </summary>
Public Module ModAllgTranNet

    Private myClsLanguage As New clsLanguage


    Public Function Trt(ByVal parOriginal As String) As String
        Trt = myClsLanguage.Trt(parOriginal)
    End Function

    Public Function Trt(ByVal parOriginal As String, parForDotNetControl As Boolean) As String
        Trt = myClsLanguage.Trt(parOriginal)
    End Function

    Public Function TransForm(ByVal parForm As Form, Optional ByVal parC1Ribbon As Object = Nothing) As Boolean
        TransForm = myClsLanguage.TransForm(parForm, parC1Ribbon)
    End Function

    Public Sub DestroyTranslateServer()
        If Not myClsLanguage Is Nothing Then myClsLanguage.ReleaseVB6TranslateServer()
    End Sub

End Module
