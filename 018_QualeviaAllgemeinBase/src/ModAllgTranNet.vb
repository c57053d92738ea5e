' Exposes translation helpers as module functions that all forward to one shared clsLanguage
' instance held in a module field. TransForm translates a form and, optionally, its ribbon.
' DestroyTranslateServer releases that instance's server.
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports System.Windows.Forms

Public Module ModAllgTranNet
    Dim myClsLanguage As New clsLanguage

    Public Function Trt(ByVal parOriginal As String) As String
        Return myClsLanguage.Trt(parOriginal)
    End Function
    ''' <summary>
    ''' parForDotNetControl is ignored, so both overloads return the same text.
    ''' </summary>
    Public Function Trt(ByVal parOriginal As String, ByVal parForDotNetControl As Boolean) As String
        Return myClsLanguage.Trt(parOriginal)
    End Function

    Public Function TransForm(ByVal parForm As Form, Optional ByVal parC1Ribbon As Object = Nothing) As Boolean
        Return myClsLanguage.TransForm(parForm, parC1Ribbon)
    End Function

    ''' <summary>
    ''' ReleaseVB6TranslateServer
    ''' </summary>
    ''' <remarks>Muss in Form_End aufgerufen werden, wo die Translation für die Projekt-Haupt-Form beendet werden soll.</remarks>
    Public Sub DestroyTranslateServer()
        ' The Nothing check guards the release call.
        If Not myClsLanguage Is Nothing Then myClsLanguage.ReleaseVB6TranslateServer()
    End Sub

End Module
