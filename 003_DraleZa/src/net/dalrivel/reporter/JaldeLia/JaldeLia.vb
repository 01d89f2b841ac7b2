' Acts as a SOAP client for one remote operation, InsertUserInfo, which takes four integers and
' returns one integer. SoapHttpClientProtocol handles the XML serialization and the HTTP
' transport. This class supplies only the operation name, the argument order and the endpoint. The
' blocking call and the Begin/End pair both reach the same operation with the same argument order.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols

Namespace net.dalrivel.reporter.JaldeLia
	
	<System.Diagnostics.DebuggerStepThroughAttribute(),  _
	 System.ComponentModel.DesignerCategoryAttribute("code"),  _
	 System.Web.Services.WebServiceBindingAttribute(Name:="JaldeLiaSoap", [Namespace]:="http://tempuri.org/JaldeLia/JaldeLia")>  _
	Public Class JaldeLia
		Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
		
		Public Sub New()
			MyBase.New
			' This is the default endpoint. Assign Url after construction to target another
			' server.
			Me.Url = "http://reporter.example/JaldeLia/JaldeLia.asmx"
		End Sub
		
		<System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/JaldeLia/JaldeLia/InsertUserInfo", RequestNamespace:="http://tempuri.org/JaldeLia/JaldeLia", ResponseNamespace:="http://tempuri.org/JaldeLia/JaldeLia", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
		Public Function InsertUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argSystemID As Integer, ByVal argValue As Integer) As Integer
			' Invoke sends the arguments in this order as wrapped literal elements. Element 0 of
			' the result holds the reply's return value, converted to Integer.
			Dim results() As Object = Me.Invoke("InsertUserInfo", New Object() {argDalriVelID, argQuestionID, argSystemID, argValue})
			Return CType(results(0),Integer)
		End Function
		
		Public Function BeginInsertUserInfo(ByVal argDalriVelID As Integer, ByVal argQuestionID As Integer, ByVal argSystemID As Integer, ByVal argValue As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
			Return Me.BeginInvoke("InsertUserInfo", New Object() {argDalriVelID, argQuestionID, argSystemID, argValue}, callback, asyncState)
		End Function
		
		''' <summary>
		''' Pass the IAsyncResult returned by BeginInsertUserInfo. EndInvoke waits for the reply and
		''' raises any failure from the call.
		''' </summary>
		Public Function EndInsertUserInfo(ByVal asyncResult As System.IAsyncResult) As Integer
			Dim results() As Object = Me.EndInvoke(asyncResult)
			Return CType(results(0),Integer)
		End Function
	End Class
	
End Namespace
