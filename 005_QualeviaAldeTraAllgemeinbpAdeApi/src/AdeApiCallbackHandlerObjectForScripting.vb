' Script in the browser calls this COM-visible object's `Callback` with a method name and a JSON
' parameter string. It maps the name to a callback type, logs the call and raises the matching
' .NET event with freshly parsed arguments. Export and DragStart share the same argument type, and
' names outside the three handled types raise nothing.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Qualevia.AldeTra.Allgemein.bp_AdeApi.AdeApi

''' <summary>
''' COM visibility with an automatic dispatch interface lets the object be passed to WebView2's
''' `AddHostObjectToScript` and called late-bound from script.
''' </summary>
<ComVisible(True)>
<ClassInterface(ClassInterfaceType.AutoDispatch)>
<Description("Erweiterung der Scripting-Funktionen für die Ade-Api")>
<Guid("A7652432-26DA-4FEC-91AB-90E34CF34A4C")>
Public Class AdeApiCallbackHandlerObjectForScripting

    Private Shared ReadOnly mLogger As ILog = Logger.Instance

    <ComVisible(True)>
    Public Sub Callback(method As String, parameters As String)
        Dim type = AdeApi.GetCallbackType(method)

        mLogger.DebugFormat("Callback: {0},{1} -> {2}", method, parameters, type)
        ' Any other callback type falls through silently, so only the debug log shows that it
        ' arrived.
        Select Case type
            Case AdeCallbackType.Export
                ' The arguments are parsed before the event is raised, so a parse exception
                ' returns to the script caller and no handler runs; with no subscribers,
                ' `RaiseEvent` does nothing.
                OnExport(New AdeApiCallbackExportEventArgs(parameters))
            Case AdeCallbackType.DragStart
                OnDragStart(New AdeApiCallbackExportEventArgs(parameters))
            Case AdeCallbackType.LocationChanged
                OnLocationChanged(New AdeApiCallbackLocationEventArgs(parameters))
        End Select
    End Sub

    Public Event Export As EventHandler(Of AdeApiCallbackExportEventArgs)
    Public Event DragStart As EventHandler(Of AdeApiCallbackExportEventArgs)
    Public Event LocationChanged As EventHandler(Of AdeApiCallbackLocationEventArgs)

    Private Sub OnExport(args As AdeApiCallbackExportEventArgs)
        RaiseEvent Export(Me, args)
    End Sub

    Private Sub OnDragStart(args As AdeApiCallbackExportEventArgs)
        RaiseEvent DragStart(Me, args)
    End Sub

    Private Sub OnLocationChanged(args As AdeApiCallbackLocationEventArgs)
        RaiseEvent LocationChanged(Me, args)
    End Sub

End Class
