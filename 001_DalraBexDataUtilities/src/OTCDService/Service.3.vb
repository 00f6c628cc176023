' Extends a SOAP HTTP client with calls to a remote web service that either block until the reply
' arrives or run in the background. Each blocking method passes its arguments, in order, to Invoke
' and casts the first element of the returned array to the result type. Each background method
' creates its operation's completion callback on the first call and reuses it afterwards, handing
' it to InvokeAsync. The callback then copies the outcome into typed event arguments and raises
' the matching Completed event, which is how callers receive background results.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService
    
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Event LogActivityByClientCompleted As LogActivityByClientCompletedEventHandler
        
        '''<remarks/>
        Public Event IncrementDownloadCountCompleted As IncrementDownloadCountCompletedEventHandler
        
        '''<remarks/>
        Public Event TicketListCompleted As TicketListCompletedEventHandler
        
        '''<remarks/>
        Public Event TicketSchemaCompleted As TicketSchemaCompletedEventHandler
        
        '''<remarks/>
        Public Event TicketDetailCompleted As TicketDetailCompletedEventHandler
        
        '''<remarks/>
        Public Event TicketAddCompleted As TicketAddCompletedEventHandler
        
        '''<remarks/>
        Public Event TicketAddDetailCompleted As TicketAddDetailCompletedEventHandler
        
        '''<remarks/>
        Public Event GetServerUTCTimeCompleted As GetServerUTCTimeCompletedEventHandler
        
        '''<remarks/>
        Public Event SendCancellationRequestCompleted As SendCancellationRequestCompletedEventHandler
        
        '''<remarks/>
        Public Event WithdrawAccountCancellationCompleted As WithdrawAccountCancellationCompletedEventHandler
        
        '''<remarks/>
        Public Event RouteOptimizationCompleted As RouteOptimizationCompletedEventHandler
        
        '''<remarks/>
        Public Event GetRouteCompleted As GetRouteCompletedEventHandler
        
        '''<remarks/>
        Public Event GetWebPortalDefaultFilesCompleted As GetWebPortalDefaultFilesCompletedEventHandler
        
        '''<remarks/>
        Public Event SetWebPortalFilesCompleted As SetWebPortalFilesCompletedEventHandler
        
        '''<remarks/>
        Public Event CompanyIDFromDBNameCompleted As CompanyIDFromDBNameCompletedEventHandler
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetWebServiceAddress", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebServiceAddress(ByVal CompanyID As String, ByVal WebServiceType As Integer) As String
            ' The object array must follow the web method's parameter order, because the wrapped
            ' parameter style sends the values by position. A SOAP fault from the server surfaces
            ' as an exception thrown by Invoke, not as a return value.
            Dim results() As Object = Me.Invoke("GetWebServiceAddress", New Object() {CompanyID, WebServiceType})
            ' The response carries one return value, so element zero holds the address string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebServiceAddressAsync(ByVal CompanyID As String, ByVal WebServiceType As Integer)
            ' With no user state, several overlapping calls cannot be told apart in the completion
            ' event.
            Me.GetWebServiceAddressAsync(CompanyID, WebServiceType, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebServiceAddressAsync(ByVal CompanyID As String, ByVal WebServiceType As Integer, ByVal userState As Object)
            ' The delegate is built only when the field is still Nothing, so later calls share one
            ' callback instead of creating a new one each time.
            If (Me.GetWebServiceAddressOperationCompleted Is Nothing) Then
                Me.GetWebServiceAddressOperationCompleted = AddressOf Me.OnGetWebServiceAddressOperationCompleted
            End If
            ' This call returns at once. The result arrives later through the callback, and
            ' userState comes back unchanged so the caller can match each reply to its request.
            Me.InvokeAsync("GetWebServiceAddress", New Object() {CompanyID, WebServiceType}, Me.GetWebServiceAddressOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebServiceAddressOperationCompleted(ByVal arg As Object)
            ' In Visual Basic the hidden GetWebServiceAddressCompletedEvent field stays Nothing
            ' until a handler is attached. In that case the result is dropped without any notice.
            If (Not (Me.GetWebServiceAddressCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Errors and cancellation are reported through the event arguments rather than
                ' thrown, so handlers must check Error and Cancelled before reading the result.
                RaiseEvent GetWebServiceAddressCompleted(Me, New GetWebServiceAddressCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/ValidateToken", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidateToken(ByVal Token As String) As Boolean
            Dim results() As Object = Me.Invoke("ValidateToken", New Object() {Token})
            ' The cast throws if the reply cannot be converted to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidateTokenAsync(ByVal Token As String)
            ' Delegates to the overload below with no user state.
            Me.ValidateTokenAsync(Token, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidateTokenAsync(ByVal Token As String, ByVal userState As Object)
            If (Me.ValidateTokenOperationCompleted Is Nothing) Then
                Me.ValidateTokenOperationCompleted = AddressOf Me.OnValidateTokenOperationCompleted
            End If
            ' Uses the same positional argument array as the blocking ValidateToken, but the
            ' Boolean result reaches callers only through the completion callback.
            Me.InvokeAsync("ValidateToken", New Object() {Token}, Me.ValidateTokenOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
