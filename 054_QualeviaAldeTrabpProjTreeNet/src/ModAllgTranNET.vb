Imports System.Reflection
Imports C1.Win.C1Ribbon
Imports _bp.ModBpIniNet
Imports _bp.FunktionenNet

Public Module ModAllgTranNet
    ''' <summary>
    ''' One instance serves the whole process; its settings are read once when the module is first
    ''' used.
    ''' </summary>
    Private myClsLanguage As New clsLanguage()

    Public Function Trt(ByVal parOriginal As String) As String
        Return myClsLanguage.Trt(parOriginal)
    End Function
    ''' <summary>
    ''' Function used to translate Strings in DotNet Controls
    ''' </summary>
    ''' <param name="parOriginal"></param>
    ''' <param name="parForDotNetControl">
    ''' Param is not used but necessary to differ signature from vb6 version of class.
    ''' Call with parameter True so Transform calls DotNet version of Transform</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Trt(ByVal parOriginal As String, ByVal parForDotNetControl As Boolean) As String
        ' The flag is ignored; both overloads give the same result.
        Return myClsLanguage.Trt(parOriginal)
    End Function

    Public Function TransForm(ByVal parForm As Form, Optional parC1Ribbon As Object = Nothing) As Boolean
        Return myClsLanguage.TransForm(parForm, parC1Ribbon)
    End Function

    ''' <summary>
    ''' Release interface to vb6 server
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub DestroyTranslateServer()
        ' A later Trt call creates the COM server again.
        If Not myClsLanguage Is Nothing Then myClsLanguage.ReleaseVB6TranslateServer()
    End Sub

End Module
