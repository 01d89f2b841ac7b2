Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports System.Configuration

Namespace userinfo
    
    ''' <summary>
    ''' SOAP client proxy for the user-information service. The base class handles transport and
    ''' XML, and the binding namespace must match the service's.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="UserInfoSoap", [Namespace]:="http://tempuri.org/userinfo/UserInfo")>  _
    Public Class UserInfo
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' The endpoint is fixed here, unlike ccav2's, which can come from configuration. Set Url
        ''' afterwards to point elsewhere.
        ''' </summary>
        Public Sub New()
            MyBase.New
            Me.Url = "http://userinfo.contentsvc.example/userinfo/userinfo.asmx"
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/userinfo/UserInfo/UploadUserInfo", RequestNamespace:="http://tempuri.org/userinfo/UserInfo", ResponseNamespace:="http://tempuri.org/userinfo/UserInfo", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argValue As String, ByVal argSystemID As Integer) As Integer
            ' Sends one question's answer as text for one user and system. The first response part
            ' is the integer result.
            Dim results() As Object = Me.Invoke("UploadUserInfo", New Object() {argDalriVelID, argQuestionID, argValue, argSystemID})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Pair this with EndUploadUserInfo using the returned IAsyncResult.
        ''' </summary>
        Public Function BeginUploadUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argValue As String, ByVal argSystemID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UploadUserInfo", New Object() {argDalriVelID, argQuestionID, argValue, argSystemID}, callback, asyncState)
        End Function
        
        Public Function EndUploadUserInfo(ByVal asyncResult As System.IAsyncResult) As Integer
            ' Blocks until the call finishes; any fault raised during the call surfaces here.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
    End Class
End Namespace

Namespace dsv2
    
    ''' <summary>
    ''' SOAP client proxy for the main content service, which FileTransfer uses to pull a file in
    ''' numbered blocks. Each operation has a blocking form plus a Begin/End pair that share the
    ''' operation name and argument order.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ccav2Soap", [Namespace]:="http://tempuri.org/")>  _
    Public Class ccav2
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' An appSettings entry with this key overrides the endpoint. When the key is absent
            ' AppSettings returns Nothing, and the built-in address is used.
            Dim urlSetting As String = System.Configuration.ConfigurationSettings.AppSettings("GaltaTo.dsv2.ccav2")
            If (Not (urlSetting) Is Nothing) Then
                Me.Url = (urlSetting & "")
            Else
                Me.Url = "http://dsv2.contentsvc.example/ccav2/ccav2.asmx"
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetNewMILEDEX", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNewMILEDEX(ByVal argInboundVersion As String, ByVal argSystemID As Integer) As FileBlock
            ' Returns a FileBlock, so this operation's payload arrives in FileData, the same as in
            ' GetFileBlock.
            Dim results() As Object = Me.Invoke("GetNewMILEDEX", New Object() {argInboundVersion, argSystemID})
            Return CType(results(0),FileBlock)
        End Function
        
        Public Function BeginGetNewMILEDEX(ByVal argInboundVersion As String, ByVal argSystemID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetNewMILEDEX", New Object() {argInboundVersion, argSystemID}, callback, asyncState)
        End Function
        
        Public Function EndGetNewMILEDEX(ByVal asyncResult As System.IAsyncResult) As FileBlock
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileBlock)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetServerTime", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerTime() As Date
            ' New Object(-1) {} is an empty argument array, because the operation takes no
            ' parameters.
            Dim results() As Object = Me.Invoke("GetServerTime", New Object(-1) {})
            Return CType(results(0),Date)
        End Function
        
        Public Function BeginGetServerTime(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetServerTime", New Object(-1) {}, callback, asyncState)
        End Function
        
        Public Function EndGetServerTime(ByVal asyncResult As System.IAsyncResult) As Date
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Date)
        End Function
        
        ''' <summary>
        ''' FileTransfer calls this with a 1-based sequence number and its packet size. The caller
        ''' treats a block whose SeqNo differs from argPSeq as an error, and one whose PacketSize is
        ''' below argPSize as the last block.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileBlock", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFileBlock(ByVal argSystemID As Integer, ByVal argFileID As Integer, ByVal argPSeq As Long, ByVal argPSize As Long) As FileBlock
            Dim results() As Object = Me.Invoke("GetFileBlock", New Object() {argSystemID, argFileID, argPSeq, argPSize})
            Return CType(results(0),FileBlock)
        End Function
        
        ''' <summary>
        ''' Same request without waiting; finish it with EndGetFileBlock and the returned
        ''' IAsyncResult.
        ''' </summary>
        Public Function BeginGetFileBlock(ByVal argSystemID As Integer, ByVal argFileID As Integer, ByVal argPSeq As Long, ByVal argPSize As Long, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFileBlock", New Object() {argSystemID, argFileID, argPSeq, argPSize}, callback, asyncState)
        End Function
        
        Public Function EndGetFileBlock(ByVal asyncResult As System.IAsyncResult) As FileBlock
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),FileBlock)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetSystemID", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSystemID(ByVal argDSID As Integer) As Integer
            ' Sends argDSID and casts the first response part to Integer.
            Dim results() As Object = Me.Invoke("GetSystemID", New Object() {argDSID})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginGetSystemID(ByVal argDSID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetSystemID", New Object() {argDSID}, callback, asyncState)
        End Function
        
        Public Function EndGetSystemID(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Same operation name and arguments as the proxy in the clicks namespace, but sent under
        ''' this binding's namespace and SOAPAction to this class's endpoint. The two proxies
        ''' therefore are not interchangeable.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadClicks", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadClicks(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argFileSetID As Integer, ByVal argClickDate As Date, ByVal argClickID As Integer, ByVal argFileID As Integer) As Integer
            Dim results() As Object = Me.Invoke("UploadClicks", New Object() {argSystemid, argDalriVelID, argFileSetID, argClickDate, argClickID, argFileID})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginUploadClicks(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argFileSetID As Integer, ByVal argClickDate As Date, ByVal argClickID As Integer, ByVal argFileID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UploadClicks", New Object() {argSystemid, argDalriVelID, argFileSetID, argClickDate, argClickID, argFileID}, callback, asyncState)
        End Function
        
        Public Function EndUploadClicks(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/UploadErrors", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UploadErrors(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argErrorText As Integer, ByVal argErrorDate As Date, ByVal argErrorID As Integer) As Integer
            ' Five arguments are sent in this order, and the integer result is the first response
            ' part.
            Dim results() As Object = Me.Invoke("UploadErrors", New Object() {argSystemid, argDalriVelID, argErrorText, argErrorDate, argErrorID})
            Return CType(results(0),Integer)
        End Function
        
        Public Function BeginUploadErrors(ByVal argSystemid As Integer, ByVal argDalriVelID As Integer, ByVal argErrorText As Integer, ByVal argErrorDate As Date, ByVal argErrorID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UploadErrors", New Object() {argSystemid, argDalriVelID, argErrorText, argErrorDate, argErrorID}, callback, asyncState)
        End Function
        
        Public Function EndUploadErrors(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetFileSets", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetFileSets(ByVal argSystemID As Integer, ByVal argChannelID As Integer) As ServerFileSet()
            ' Lists the file sets for one channel; the first response part is cast straight to a
            ' ServerFileSet array.
            Dim results() As Object = Me.Invoke("GetFileSets", New Object() {argSystemID, argChannelID})
            Return CType(results(0),ServerFileSet())
        End Function
        
        ''' <summary>
        ''' Starts the request without waiting; EndGetFileSets with this IAsyncResult yields the
        ''' array.
        ''' </summary>
        Public Function BeginGetFileSets(ByVal argSystemID As Integer, ByVal argChannelID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetFileSets", New Object() {argSystemID, argChannelID}, callback, asyncState)
        End Function
        
        Public Function EndGetFileSets(ByVal asyncResult As System.IAsyncResult) As ServerFileSet()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ServerFileSet())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/GetContentFiles", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetContentFiles(ByVal argSystemID As Integer, ByVal argFileSetID As Integer) As ServerContentFile()
            ' Lists the content files of one file set. Each element arrives as a ServerContentFile
            ' whose fields map to XML elements by name.
            Dim results() As Object = Me.Invoke("GetContentFiles", New Object() {argSystemID, argFileSetID})
            Return CType(results(0),ServerContentFile())
        End Function
        
        Public Function BeginGetContentFiles(ByVal argSystemID As Integer, ByVal argFileSetID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetContentFiles", New Object() {argSystemID, argFileSetID}, callback, asyncState)
        End Function
        
        Public Function EndGetContentFiles(ByVal asyncResult As System.IAsyncResult) As ServerContentFile()
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ServerContentFile())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/MILEDEXCheckInWithServer", RequestNamespace:="http://tempuri.org/", ResponseNamespace:="http://tempuri.org/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function MILEDEXCheckInWithServer(ByVal argInboundVersion As String, ByVal argSystemID As Integer) As Integer
            ' Sends the client's version string with its system ID and returns the service's
            ' integer answer.
            Dim results() As Object = Me.Invoke("MILEDEXCheckInWithServer", New Object() {argInboundVersion, argSystemID})
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Asynchronous form; finish it with EndMILEDEXCheckInWithServer.
        ''' </summary>
        Public Function BeginMILEDEXCheckInWithServer(ByVal argInboundVersion As String, ByVal argSystemID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("MILEDEXCheckInWithServer", New Object() {argInboundVersion, argSystemID}, callback, asyncState)
        End Function
        
        Public Function EndMILEDEXCheckInWithServer(ByVal asyncResult As System.IAsyncResult) As Integer
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Integer)
        End Function
    End Class
    
    ''' <summary>
    ''' Wire shape of one block. The XmlType namespace must match the service's schema, or
    ''' deserialization leaves the fields unset.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class FileBlock
        
        Public FileID As Long
        
        ''' <summary>
        ''' FileTransfer compares this against the sequence number it asked for.
        ''' </summary>
        Public SeqNo As Long
        
        ''' <summary>
        ''' Count of valid bytes in FileData. FileTransfer writes exactly this many, and a value
        ''' below the requested size ends the transfer.
        ''' </summary>
        Public PacketSize As Long
        
        ''' <summary>
        ''' Carried as base64 text in the XML; XmlSerializer decodes it into bytes.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public FileData() As Byte
    End Class
    
    ''' <summary>
    ''' Public fields are serialized by name as child elements, so renaming one breaks the mapping
    ''' with the service.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ServerContentFile
        
        Public ExpirationDate As Date
        
        Public FileSize As Integer
        
        Public AllowControls As Integer
        
        Public FileName As String
        
        Public ContentID As Integer
        
        Public Playorder As Integer
        
        Public DownloadGroupID As Integer
        
        Public OrderInGroup As Integer
    End Class
    
    ''' <summary>
    ''' One server-side file set, returned in arrays by GetFileSets. Its fields map to XML elements
    ''' by name, so renaming a field breaks deserialization.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://tempuri.org/")>  _
    Public Class ServerFileSet
        
        Public LeaveBehindImage As String
        
        Public LeaveBehindURL As String
        
        Public FileSetID As Integer
        
        Public Remove As Integer
        
        Public GroupID As Integer
        
        Public Thumbnail As String
        
        Public SetName As String
        
        Public Description As String
        
        Public Priority As Integer
        
        Public ShouldUpdate As Integer
    End Class
End Namespace
