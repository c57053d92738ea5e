' Module-level wrappers forwarding translation calls to one shared clsLanguage instance, whose
' translate server DestroyTranslateServer releases.
Option Explicit On

Imports System.Windows.Forms
Public Module ModAllgTranNet
    Private myClsLanguage As New clsLanguage

    Public Function Trt(ByVal parOriginal As String) As String
        Return myClsLanguage.Trt(parOriginal)
    End Function

    ''' <summary>
    ''' The Boolean argument is not passed on, so both overloads translate the same way.
    ''' </summary>
    Public Function Trt(ByVal parOriginal As String, ByVal parForDotNetControl As Boolean) As String
        Return myClsLanguage.Trt(parOriginal)
    End Function

    Public Function TransForm(ByVal parForm As Form, Optional ByVal parC1Ribbon As Object = Nothing) As Boolean
        Return myClsLanguage.TransForm(parForm, parC1Ribbon)
    End Function
    Public Sub DestroyTranslateServer()
        If Not myClsLanguage Is Nothing Then myClsLanguage.ReleaseVB6TranslateServer()
    End Sub
End Module
