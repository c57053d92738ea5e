''' <summary>
''' Forwards text and form translation to one clsLanguage instance kept for the module's lifetime,
''' so all callers share its settings and its COM translation object until DestroyTranslateServer
''' releases it; the Boolean Trt overload ignores its flag.
''' </summary>
Public Module ModAllgTranNet


    Private myClsLanguage As New clsLanguage

#Region "Trt Funktion"
    Public Function Trt(parOriginal As String) As String
        Return myClsLanguage.Trt(parOriginal)
    End Function

    Public Function Trt(parOriginal As String, parForDotNetControl As Boolean) As String
        Return myClsLanguage.Trt(parOriginal)
    End Function
#End Region

#Region "Form übersetzen"
    Public Function TransForm(parForm As Form, Optional parC1Ribbon As Object = Nothing) As Boolean
        Return myClsLanguage.TransForm(parForm, parC1Ribbon)
    End Function
#End Region

#Region "Destroy Trans Server"
    Public Sub DestroyTranslateServer()
        If Not (myClsLanguage Is Nothing) Then
            myClsLanguage.ReleaseVB6TranslateServer()
        End If
    End Sub
#End Region

End Module
