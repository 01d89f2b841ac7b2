Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Namespace clicks
    
    ''' <summary>
    ''' SOAP client proxy for a single UploadClicks operation. SoapHttpClientProtocol does the HTTP
    ''' and XML work, and the binding namespace and the SOAPAction below must match the service
    ''' exactly or calls fail.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UploadClicksSoap", [Namespace]:="http://tempuri.org/UpLoadClicks/UploadClicks")>  _
    Public Class UploadClicks
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The endpoint is fixed here rather than read from configuration. Set Url after
        ''' construction to reach another server.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = "http://clicks.contentsvc.example/UpLoadClicks/uploadclicks.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UpLoadClicks/UploadClicks/UploadClicks", RequestNamespace:="http://tempuri.org/UpLoadClicks/UploadClicks", ResponseNamespace:="http://tempuri.org/UpLoadClicks/UploadClicks", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadClicks(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argFileSetID As Integer, ByVal argClickDate As Date, ByVal argClickID As Integer, ByVal argFileID As Integer) As Integer
            ' Invoke sends the six arguments in this order as request elements and returns the
            ' response parts. Element 0 holds the integer result.
            Dim results() As Object = Me.Invoke("UploadClicks", New Object() {argSystemid, argDalriVelID, argFileSetID, argClickDate, argClickID, argFileID})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Asynchronous form of the same request. Read its result by passing the returned
        ''' IAsyncResult to EndUploadClicks; the callback, if given, runs when the response arrives.
        ''' </summary>
        Public Function BeginUploadClicks(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argFileSetID As Integer, ByVal argClickDate As Date, ByVal argClickID As Integer, ByVal argFileID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UploadClicks", New Object() {argSystemid, argDalriVelID, argFileSetID, argClickDate, argClickID, argFileID}, callback, asyncState)
        End Function
        
        ''' <summary>
        ''' Completes a BeginUploadClicks call, blocking until the response is in. A SOAP fault or
        ''' transport error from the call surfaces here.
        ''' </summary>
        Public Function EndUploadClicks(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
    End Class
End Namespace
