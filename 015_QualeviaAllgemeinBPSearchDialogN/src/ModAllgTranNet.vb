''' <summary>
''' Passes translation calls through to one clsLanguage instance created with the module: Trt
''' translates a string, TransForm a form with an optional ribbon object, and DestroyTranslateServer
''' releases that instance's VB6 translate server. The second Trt overload ignores its Boolean
''' argument.
''' </summary>
Public Module ModAllgTranNet

    Dim myClsLanguage As clsLanguage = New clsLanguage 'TransLate ..

    Public Function Trt(ByVal parOriginal As String) As String  'Für .Net gedacht
        Return myClsLanguage.Trt(parOriginal)
    End Function
    Public Function Trt(ByVal parOriginal As String, ByVal parForDotNetControl As Boolean) As String  'Für .Net gedacht
        Return myClsLanguage.Trt(parOriginal)
    End Function


    Public Function TransForm(parForm As Form, Optional parC1Ribbon As Object = Nothing) As Boolean
        Return myClsLanguage.TransForm(parForm, parC1Ribbon)
    End Function

    Public Sub DestroyTranslateServer()
        If myClsLanguage IsNot Nothing Then
            myClsLanguage.ReleaseVB6TranslateServer()
        End If
    End Sub

End Module
