' Wraps two remote SOAP operations that take events out of processing: one for a single item Guid
' and one for all items. Each operation has a blocking method that passes its name and an argument
' array to the inherited Invoke. Its Async overloads use InvokeAsync instead and report back
' through a callback delegate that raises a completed event.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexMS
    
    Partial Public Class CompanyAdminService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/RemoveEventFromProcessing"& _ 
            "", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RemoveEventFromProcessing(ByVal itemID As System.Guid)
            Me.Invoke("RemoveEventFromProcessing", New Object() {itemID})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RemoveEventFromProcessingAsync(ByVal itemID As System.Guid)
            ' Passes Nothing as user state, so handlers cannot tell overlapping calls apart by it.
            Me.RemoveEventFromProcessingAsync(itemID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RemoveEventFromProcessingAsync(ByVal itemID As System.Guid, ByVal userState As Object)
            ' The callback delegate is created on the first async call and then reused by every
            ' later one.
            If (Me.RemoveEventFromProcessingOperationCompleted Is Nothing) Then
                Me.RemoveEventFromProcessingOperationCompleted = AddressOf Me.OnRemoveEventFromProcessingOperationCompleted
            End If
            Me.InvokeAsync("RemoveEventFromProcessing", New Object() {itemID}, Me.RemoveEventFromProcessingOperationCompleted, userState)
        End Sub
        
        Private Sub OnRemoveEventFromProcessingOperationCompleted(ByVal arg As Object)
            ' Reads the backing field VB generates for the event; with no handler attached, the
            ' completion, including any error, is dropped silently.
            If (Not (Me.RemoveEventFromProcessingCompletedEvent) Is Nothing) Then
                ' Only Error, Cancelled and UserState are passed on, since the operation returns
                ' no result.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent RemoveEventFromProcessingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/RemoveAllEventsFromProcessing"& _ 
            "", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RemoveAllEventsFromProcessing()
            ' Object(-1) declares an array with upper bound -1, that is, zero elements, as this
            ' operation takes no parameters.
            Me.Invoke("RemoveAllEventsFromProcessing", New Object(-1) {})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RemoveAllEventsFromProcessingAsync()
            ' Passes Nothing as user state, as the single-item overload does.
            Me.RemoveAllEventsFromProcessingAsync(Nothing)
        End Sub
        
    End Class
    
End Namespace
