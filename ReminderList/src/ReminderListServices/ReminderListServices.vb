' Calls a remote SOAP web service over HTTP to fetch a user's reminder list items, delete items,
' and turn an integer temporary ID into a user Guid. Each operation has a blocking method and a
' Begin/End pair. The IAsyncResult a Begin call returns must be passed to the matching End method
' to get the result or see a fault. Invoke and EndInvoke return the deserialized response as an
' object array whose first element is cast to the declared return type. ReminderListItem is the
' XML shape sent in both directions.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace ReminderListServices
    
    ''' <summary>
    ''' The binding attribute ties the SOAP messages of every method below to the named binding and
    ''' XML namespace.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Web.Services.WebServiceBindingAttribute(Name:="ReminderListServicesSoap", [Namespace]:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList")>  _
    Public Class ReminderListServices
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        Public Sub New()
            MyBase.New
            ' Sets the default endpoint, which callers can reassign through Url before invoking
            ' any operation.
            Me.Url = "http://reminderlist.gartenex.com/Interfaces/WebService/ReminderListServices.asmx"
        End Sub
        
        ''' <summary>
        ''' The action string and namespaces identify the operation to the server, and Literal use
        ''' with Wrapped style places the parameters inside an element named after the operation.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList/GetReminderListIt"& _ 
            "ems", RequestNamespace:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList", ResponseNamespace:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetReminderListItems(ByVal UserID As System.Guid) As ReminderListItem()
            ' The name passed must match this method's own name, because Invoke locates the SOAP
            ' attribute metadata by that name.
            Dim results() As Object = Me.Invoke("GetReminderListItems", New Object() {UserID})
            ' The response carries one value, so element 0 is the item array, and CType throws if
            ' it holds another type.
            Return CType(results(0),ReminderListItem())
        End Function
        
        Public Function BeginGetReminderListItems(ByVal UserID As System.Guid, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Starts the request without blocking; callback runs on completion and asyncState
            ' comes back through the IAsyncResult.
            Return Me.BeginInvoke("GetReminderListItems", New Object() {UserID}, callback, asyncState)
        End Function
        
        Public Function EndGetReminderListItems(ByVal asyncResult As System.IAsyncResult) As ReminderListItem()
            ' Blocks until the call finishes if it has not yet, and rethrows any fault the call
            ' raised.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),ReminderListItem())
        End Function
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList/DeleteItemsFromRem"& _ 
            "inderList", RequestNamespace:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList", ResponseNamespace:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteItemsFromReminderList(ByVal ReminderListItemsToDelete() As ReminderListItem)
            ' There is no return value, so the result array is discarded and failure shows up only
            ' as an exception.
            Me.Invoke("DeleteItemsFromReminderList", New Object() {ReminderListItemsToDelete})
        End Sub
        
        Public Function BeginDeleteItemsFromReminderList(ByVal ReminderListItemsToDelete() As ReminderListItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DeleteItemsFromReminderList", New Object() {ReminderListItemsToDelete}, callback, asyncState)
        End Function
        
        Public Sub EndDeleteItemsFromReminderList(ByVal asyncResult As System.IAsyncResult)
            ' Must still be called to learn whether the delete succeeded, since faults surface
            ' here.
            Me.EndInvoke(asyncResult)
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList/GetUserIDFromTempI"& _ 
            "D", RequestNamespace:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList", ResponseNamespace:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserIDFromTempID(ByVal TempID As Integer) As System.Guid
            Dim results() As Object = Me.Invoke("GetUserIDFromTempID", New Object() {TempID})
            ' Element 0 is unboxed to the Guid returned for the given temporary ID.
            Return CType(results(0),System.Guid)
        End Function
        
        Public Function BeginGetUserIDFromTempID(ByVal TempID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("GetUserIDFromTempID", New Object() {TempID}, callback, asyncState)
        End Function
        
        Public Function EndGetUserIDFromTempID(ByVal asyncResult As System.IAsyncResult) As System.Guid
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),System.Guid)
        End Function
    End Class
    
    ''' <summary>
    ''' The type's XML namespace must match the service's so items deserialize from responses and
    ''' serialize into delete requests.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://ReminderList.Gartenex.Com/Interfaces/WebService/ReminderList")>  _
    Public Class ReminderListItem
        
        ''' <summary>
        ''' Public fields are what XmlSerializer reads and writes here, each becoming an element
        ''' named after the field.
        ''' </summary>
        Public ReminderListItemID As System.Guid
        
        Public ReminderListID As System.Guid
        
        Public Quantity As Decimal
        
        Public Name As String
        
        Public DateCreated As Date
        
        Public DateUpdated As Date
    End Class
    
End Namespace
