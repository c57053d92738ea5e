Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace WS_DBD

    ''' <summary>
    ''' Client of the STLB-Bau online web service. The address comes from the setting
    ''' NetDBDonline_WS_DBD_TSTLBBau_WSDL_V1 (the host's configuration file). A call that the service
    ''' refuses ends in a SoapException whose message is the service's text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.9037.0"),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.ComponentModel.DesignerCategoryAttribute("code"),
     System.Web.Services.WebServiceBindingAttribute(Name:="ISTLBBau_WSDL_V1binding", [Namespace]:="urn:STLBBau_WSDL_V1")>
    Partial Public Class TSTLBBau_WSDL_V1
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' Each new client reads the address from the setting at construction, so a changed setting
        ''' reaches only clients created afterwards; Url can still be set on an existing client.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = Global.NetDBDonline.My.MySettings.Default.NetDBDonline_WS_DBD_TSTLBBau_WSDL_V1
        End Sub

        ''' <summary>
        ''' The SessionId returned here is the one that Clear, GAEBIn, Edit, GAEBOut and Logout
        ''' take. StatusKey and StatusMessage come back as plain strings that this method does not
        ''' check, so the caller has to read them itself.
        ''' </summary>
        <SoapDocumentMethod("urn:STLBBau_WSDL_V1#Login", RequestNamespace:="urn:STLBBau_WSDL_V1", ResponseNamespace:="urn:STLBBau_WSDL_V1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub Login(ByVal UserName As String, ByVal Password As String, ByVal ApplID As String, ByVal ForceLogin As String, <System.Runtime.InteropServices.Out()> ByRef SessionId As String, <System.Runtime.InteropServices.Out()> ByRef StatusKey As String, <System.Runtime.InteropServices.Out()> ByRef StatusMessage As String)
            ' Invoke sends the four inputs in parameter order and returns the response's out
            ' values as an array, so results(0) to results(2) map to SessionId, StatusKey and
            ' StatusMessage purely by position.
            Dim results() As Object = Me.Invoke("Login", New Object() {UserName, Password, ApplID, ForceLogin})
            SessionId = CType(results(0), String)
            StatusKey = CType(results(1), String)
            StatusMessage = CType(results(2), String)
        End Sub

        <SoapDocumentMethod("urn:STLBBau_WSDL_V1#Clear", RequestNamespace:="urn:STLBBau_WSDL_V1", ResponseNamespace:="urn:STLBBau_WSDL_V1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub Clear(ByVal SessionId As String)
            ' Clear gives no result; success shows only as the absence of an exception.
            Me.Invoke("Clear", New Object() {SessionId})
        End Sub

        <SoapDocumentMethod("urn:STLBBau_WSDL_V1#GAEBIn", RequestNamespace:="urn:STLBBau_WSDL_V1", ResponseNamespace:="urn:STLBBau_WSDL_V1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub GAEBIn(ByVal SessionId As String, <System.Runtime.InteropServices.Out()> ByRef InGaebUrl As String)
            ' The request carries only the session, and the single result is a URL string handed
            ' back unchanged.
            Dim results() As Object = Me.Invoke("GAEBIn", New Object() {SessionId})
            InGaebUrl = CType(results(0), String)
        End Sub

        <SoapDocumentMethod("urn:STLBBau_WSDL_V1#Edit", RequestNamespace:="urn:STLBBau_WSDL_V1", ResponseNamespace:="urn:STLBBau_WSDL_V1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub Edit(ByVal SessionId As String, ByVal OKExitUrl As String, ByVal CancelExitUrl As String, ByVal RefRepItems As String, ByVal SumSubItems As String, ByVal QtyZeroIfIncomplete As String, ByVal OutlineTextZeroIfIncomplete As String, <System.Runtime.InteropServices.Out()> ByRef StartUrl As String)
            ' The four switches after the exit URLs go out as strings exactly as passed. The
            ' client converts and validates nothing, so the service alone decides which values it
            ' accepts.
            Dim results() As Object = Me.Invoke("Edit", New Object() {SessionId, OKExitUrl, CancelExitUrl, RefRepItems, SumSubItems, QtyZeroIfIncomplete, OutlineTextZeroIfIncomplete})
            StartUrl = CType(results(0), String)
        End Sub

        <SoapDocumentMethod("urn:STLBBau_WSDL_V1#GAEBOut", RequestNamespace:="urn:STLBBau_WSDL_V1", ResponseNamespace:="urn:STLBBau_WSDL_V1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub GAEBOut(ByVal SessionId As String, ByVal GAEBVersion As String, <System.Runtime.InteropServices.Out()> ByRef OutGaebUrl As String)
            ' GAEBVersion is passed through as a string, and OutGaebUrl is the only value read
            ' from the response.
            Dim results() As Object = Me.Invoke("GAEBOut", New Object() {SessionId, GAEBVersion})
            OutGaebUrl = CType(results(0), String)
        End Sub

        <SoapDocumentMethod("urn:STLBBau_WSDL_V1#Logout", RequestNamespace:="urn:STLBBau_WSDL_V1", ResponseNamespace:="urn:STLBBau_WSDL_V1", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
        Public Sub Logout(ByVal SessionId As String)
            ' Like Clear, Logout returns nothing, and a failure shows only as an exception. A
            ' caller that must end the session even after an error has to call it on that path
            ' too.
            Me.Invoke("Logout", New Object() {SessionId})
        End Sub

    End Class

End Namespace
