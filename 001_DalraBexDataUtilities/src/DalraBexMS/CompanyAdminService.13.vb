' Client-side proxy for a SOAP web service. Each remote operation is offered three ways: a
' blocking call, and two asynchronous overloads that report back through an event. The blocking
' member packs its arguments into an object array, passes it with the operation name to the
' inherited Invoke, and casts the first element of the reply to the declared return type. The
' asynchronous overload with userState creates and caches a completion delegate in a per-operation
' field, then starts InvokeAsync. Later that delegate raises the matching Completed event with the
' result array, error, cancel flag and userState. The overload without userState just forwards
' Nothing.
Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexMS
Partial Public Class CompanyAdminService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetCommittedSequentialTrackingNumber"& _ 
        "", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetCommittedSequentialTrackingNumber() As Long
        ' Invoke looks up a method of this exact name on the proxy type to read its SOAP
        ' attribute, so the string must match the function name; renaming one without the other
        ' breaks the call. New Object(-1) {} has upper bound -1, so the argument array has zero
        ' elements, matching an operation with no parameters.
        Dim results() As Object = Me.Invoke("GetCommittedSequentialTrackingNumber", New Object(-1) {})
        ' Invoke returns the return value at index 0, followed by any out parameters. CType from
        ' Object goes through VB's runtime conversion, so a boxed numeric value of another type is
        ' converted to Long rather than rejected.
        Return CType(results(0),Long)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetCommittedSequentialTrackingNumberAsync()
        ' Forwarding Nothing as the state means the completion args carry no userState, so
        ' overlapping calls started this way cannot be told apart in the handler.
        Me.GetCommittedSequentialTrackingNumberAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetCommittedSequentialTrackingNumberAsync(ByVal userState As Object)
        ' The callback delegate is built on the first asynchronous call and kept in this field, so
        ' later calls reuse it instead of allocating a new delegate each time.
        If (Me.GetCommittedSequentialTrackingNumberOperationCompleted Is Nothing) Then
            Me.GetCommittedSequentialTrackingNumberOperationCompleted = AddressOf Me.OnGetCommittedSequentialTrackingNumberOperationCompleted
        End If
        ' Returns at once. A fault or transport error is not thrown here; it arrives later in the
        ' Error property of the completion args. The base class tracks pending calls by userState,
        ' so a non-Nothing state still in use by an unfinished call is refused.
        Me.InvokeAsync("GetCommittedSequentialTrackingNumber", New Object(-1) {}, Me.GetCommittedSequentialTrackingNumberOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' This is the callback handed to InvokeAsync. The base class posts it through the
    ''' synchronization context captured when the call started, so with a UI context the handler
    ''' runs on that UI thread.
    ''' </summary>
    Private Sub OnGetCommittedSequentialTrackingNumberOperationCompleted(ByVal arg As Object)
        ' GetCommittedSequentialTrackingNumberCompletedEvent is the hidden delegate field VB
        ' generates for the event. When no handler is attached it is Nothing, and the typed args
        ' object is never built.
        If (Not (Me.GetCommittedSequentialTrackingNumberCompletedEvent) Is Nothing) Then
            ' The base class passes an InvokeCompletedEventArgs as the callback argument, which is
            ' why this narrowing cast holds.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results is the same object array the blocking Invoke would return. The typed args
            ' wrap it together with Error, Cancelled and UserState, and the sender is this proxy
            ' instance.
            RaiseEvent GetCommittedSequentialTrackingNumberCompleted(Me, New GetCommittedSequentialTrackingNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SetSequentialTrackingNumber", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub SetSequentialTrackingNumber(ByVal number As Long)
        ' The reply array is discarded because the operation returns nothing. A SOAP fault or
        ' network failure still surfaces as an exception thrown from Invoke.
        Me.Invoke("SetSequentialTrackingNumber", New Object() {number})
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SetSequentialTrackingNumberAsync(ByVal number As Long)
        ' Same state-less forwarding as the other overloads; the number passes through unchanged.
        Me.SetSequentialTrackingNumberAsync(number, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SetSequentialTrackingNumberAsync(ByVal number As Long, ByVal userState As Object)
        ' The completion delegate for this operation is cached in its own field, separate from
        ' every other operation's.
        If (Me.SetSequentialTrackingNumberOperationCompleted Is Nothing) Then
            Me.SetSequentialTrackingNumberOperationCompleted = AddressOf Me.OnSetSequentialTrackingNumberOperationCompleted
        End If
        ' The number is boxed into a one-element argument array. The order of elements must match
        ' the parameter order of SetSequentialTrackingNumber, whose attribute supplies the SOAP
        ' action and namespaces.
        Me.InvokeAsync("SetSequentialTrackingNumber", New Object() {number}, Me.SetSequentialTrackingNumberOperationCompleted, userState)
    End Sub
    
    Private Sub OnSetSequentialTrackingNumberOperationCompleted(ByVal arg As Object)
        ' When nothing is subscribed, the completion is dropped silently, including any error it
        ' carries.
        If (Not (Me.SetSequentialTrackingNumberCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' With no return value there are no Results to expose, so plain
            ' AsyncCompletedEventArgs carries only error, cancellation and state. Handlers must
            ' check Error to learn whether the server accepted the number.
            RaiseEvent SetSequentialTrackingNumberCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GenerateRandomCustomerAccountNumb"& _ 
        "er", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GenerateRandomCustomerAccountNumber() As String
        ' The SOAP action in the attribute above is split across two string literals joined with
        ' &, which form one URI. Invoke still finds the attribute through this name, which must
        ' match the function.
        Dim results() As Object = Me.Invoke("GenerateRandomCustomerAccountNumber", New Object(-1) {})
        ' This is a reference cast, so a Nothing element in the reply comes back as Nothing rather
        ' than an empty string.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GenerateRandomCustomerAccountNumberAsync()
        ' Forwards Nothing as userState, as the other parameterless overloads do.
        Me.GenerateRandomCustomerAccountNumberAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GenerateRandomCustomerAccountNumberAsync(ByVal userState As Object)
        ' A lazily created delegate, cached once per proxy instance.
        If (Me.GenerateRandomCustomerAccountNumberOperationCompleted Is Nothing) Then
            Me.GenerateRandomCustomerAccountNumberOperationCompleted = AddressOf Me.OnGenerateRandomCustomerAccountNumberOperationCompleted
        End If
        ' Sends an empty argument array, just as the blocking call does; the result appears only
        ' in the completion event.
        Me.InvokeAsync("GenerateRandomCustomerAccountNumber", New Object(-1) {}, Me.GenerateRandomCustomerAccountNumberOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' The base class invokes this once per call, whether the call succeeded, failed or was
    ''' cancelled.
    ''' </summary>
    Private Sub OnGenerateRandomCustomerAccountNumberOperationCompleted(ByVal arg As Object)
        If (Not (Me.GenerateRandomCustomerAccountNumberCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The typed args take the raw Results array, so the account number string sits at
            ' index 0 of it, as in the blocking path.
            RaiseEvent GenerateRandomCustomerAccountNumberCompleted(Me, New GenerateRandomCustomerAccountNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GeneratePriceSetAutoNumberID", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GeneratePriceSetAutoNumberID() As Integer
        ' Same zero-argument pattern as the tracking-number call; only the SOAP action and the
        ' result type differ.
        Dim results() As Object = Me.Invoke("GeneratePriceSetAutoNumberID", New Object(-1) {})
        ' Integer conversion from Object uses VB's runtime conversion, which narrows a boxed wider
        ' number and throws OverflowException when the value does not fit.
        Return CType(results(0),Integer)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GeneratePriceSetAutoNumberIDAsync()
        ' Forwards Nothing as userState.
        Me.GeneratePriceSetAutoNumberIDAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GeneratePriceSetAutoNumberIDAsync(ByVal userState As Object)
        If (Me.GeneratePriceSetAutoNumberIDOperationCompleted Is Nothing) Then
            ' The delegate points at this proxy's own handler, so events are raised from the
            ' instance that started the call.
            Me.GeneratePriceSetAutoNumberIDOperationCompleted = AddressOf Me.OnGeneratePriceSetAutoNumberIDOperationCompleted
        End If
        ' If the proxy is disposed or the call is cancelled before the reply arrives, the handler
        ' still runs, with Cancelled or Error set.
        Me.InvokeAsync("GeneratePriceSetAutoNumberID", New Object(-1) {}, Me.GeneratePriceSetAutoNumberIDOperationCompleted, userState)
    End Sub
    
    Private Sub OnGeneratePriceSetAutoNumberIDOperationCompleted(ByVal arg As Object)
        ' The null test covers the event's backing field, not Results; a failed call with
        ' subscribers still raises the event.
        If (Not (Me.GeneratePriceSetAutoNumberIDCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Error and Results both travel in the args, so a handler must check Error before it
            ' reads the generated ID.
            RaiseEvent GeneratePriceSetAutoNumberIDCompleted(Me, New GeneratePriceSetAutoNumberIDCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/CountScheduledDeliveries", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CountScheduledDeliveries() As Integer
        ' The operation takes no arguments, so the count is decided wholly by the server.
        Dim results() As Object = Me.Invoke("CountScheduledDeliveries", New Object(-1) {})
        ' A missing value in the reply converts to 0 under VB's Object-to-Integer rules, so 0 can
        ' mean either an empty schedule or an empty reply element.
        Return CType(results(0),Integer)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CountScheduledDeliveriesAsync()
        ' Forwards Nothing as userState.
        Me.CountScheduledDeliveriesAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CountScheduledDeliveriesAsync(ByVal userState As Object)
        If (Me.CountScheduledDeliveriesOperationCompleted Is Nothing) Then
            Me.CountScheduledDeliveriesOperationCompleted = AddressOf Me.OnCountScheduledDeliveriesOperationCompleted
        End If
        ' Several of these can be outstanding at once if each carries a distinct non-Nothing
        ' userState.
        Me.InvokeAsync("CountScheduledDeliveries", New Object(-1) {}, Me.CountScheduledDeliveriesOperationCompleted, userState)
    End Sub
    
    Private Sub OnCountScheduledDeliveriesOperationCompleted(ByVal arg As Object)
        If (Not (Me.CountScheduledDeliveriesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The count is placed in the typed args through the raw Results array, in the same
            ' form as the blocking path.
            RaiseEvent CountScheduledDeliveriesCompleted(Me, New CountScheduledDeliveriesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetScheduledStops", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetScheduledStops() As System.Data.DataSet
        ' A DataSet return value is deserialized from the response XML, so each call yields a new
        ' DataSet instance.
        Dim results() As Object = Me.Invoke("GetScheduledStops", New Object(-1) {})
        ' This is a reference cast: an element of another type throws InvalidCastException instead
        ' of being converted.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetScheduledStopsAsync()
        ' Forwards Nothing as userState.
        Me.GetScheduledStopsAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetScheduledStopsAsync(ByVal userState As Object)
        If (Me.GetScheduledStopsOperationCompleted Is Nothing) Then
            Me.GetScheduledStopsOperationCompleted = AddressOf Me.OnGetScheduledStopsOperationCompleted
        End If
        ' Any DataSet produced by the asynchronous path reaches callers only through
        ' GetScheduledStopsCompleted.
        Me.InvokeAsync("GetScheduledStops", New Object(-1) {}, Me.GetScheduledStopsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetScheduledStopsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetScheduledStopsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The typed args hold Results, from which a handler receives the same DataSet the
            ' blocking call would return.
            RaiseEvent GetScheduledStopsCompleted(Me, New GetScheduledStopsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetScheduledRouteStops", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetScheduledRouteStops() As System.Data.DataSet
        ' The same shape as GetScheduledStops but a separate SOAP action; the two names must not
        ' be swapped, because Invoke resolves each by its method name.
        Dim results() As Object = Me.Invoke("GetScheduledRouteStops", New Object(-1) {})
        ' Reference cast to DataSet; Nothing passes through unchanged.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetScheduledRouteStopsAsync()
        ' Forwards Nothing as userState.
        Me.GetScheduledRouteStopsAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetScheduledRouteStopsAsync(ByVal userState As Object)
        If (Me.GetScheduledRouteStopsOperationCompleted Is Nothing) Then
            Me.GetScheduledRouteStopsOperationCompleted = AddressOf Me.OnGetScheduledRouteStopsOperationCompleted
        End If
        ' Starts the request without arguments and returns immediately.
        Me.InvokeAsync("GetScheduledRouteStops", New Object(-1) {}, Me.GetScheduledRouteStopsOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetScheduledRouteStopsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetScheduledRouteStopsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The route-stop DataSet is reached through the typed args built here.
            RaiseEvent GetScheduledRouteStopsCompleted(Me, New GetScheduledRouteStopsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetRouteStopLastRunDate", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetRouteStopLastRunDate(ByVal RouteStopID As System.Guid) As Date
        ' RouteStopID is a Guid value type, boxed into the argument array and serialized as the
        ' single wrapped parameter of the request.
        Dim results() As Object = Me.Invoke("GetRouteStopLastRunDate", New Object() {RouteStopID})
        ' Under VB's Object-to-Date conversion, a Nothing result yields Date's default value
        ' rather than an exception, so callers may see that default when the reply lacks a date.
        Return CType(results(0),Date)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetRouteStopLastRunDateAsync(ByVal RouteStopID As System.Guid)
        ' The Guid is passed by value, so a caller changing its own variable afterwards does not
        ' affect the request.
        Me.GetRouteStopLastRunDateAsync(RouteStopID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetRouteStopLastRunDateAsync(ByVal RouteStopID As System.Guid, ByVal userState As Object)
        If (Me.GetRouteStopLastRunDateOperationCompleted Is Nothing) Then
            Me.GetRouteStopLastRunDateOperationCompleted = AddressOf Me.OnGetRouteStopLastRunDateOperationCompleted
        End If
        ' The argument array is built here at call time, so RouteStopID is captured before the
        ' request starts.
        Me.InvokeAsync("GetRouteStopLastRunDate", New Object() {RouteStopID}, Me.GetRouteStopLastRunDateOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetRouteStopLastRunDateOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetRouteStopLastRunDateCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The last-run date travels inside Results at index 0, just as in the blocking call.
            RaiseEvent GetRouteStopLastRunDateCompleted(Me, New GetRouteStopLastRunDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetRouteStopLastRunDateList", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetRouteStopLastRunDateList() As String()
        ' No arguments are sent; the whole list comes from the server.
        Dim results() As Object = Me.Invoke("GetRouteStopLastRunDateList", New Object(-1) {})
        ' The cast to String() is a reference cast: Nothing passes through, and any other array
        ' type throws.
        Return CType(results(0),String())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetRouteStopLastRunDateListAsync()
        ' Forwards Nothing as userState.
        Me.GetRouteStopLastRunDateListAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetRouteStopLastRunDateListAsync(ByVal userState As Object)
        If (Me.GetRouteStopLastRunDateListOperationCompleted Is Nothing) Then
            Me.GetRouteStopLastRunDateListOperationCompleted = AddressOf Me.OnGetRouteStopLastRunDateListOperationCompleted
        End If
        ' Completion is routed through the cached delegate set just above.
        Me.InvokeAsync("GetRouteStopLastRunDateList", New Object(-1) {}, Me.GetRouteStopLastRunDateListOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetRouteStopLastRunDateListOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetRouteStopLastRunDateListCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Handlers get the string array via the typed args wrapping Results.
            RaiseEvent GetRouteStopLastRunDateListCompleted(Me, New GetRouteStopLastRunDateListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetRouteStopSchedulingLog", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetRouteStopSchedulingLog(ByVal maxResults As Integer) As System.Data.DataSet
        ' maxResults is sent as given. No range check happens on this side, so zero or negative
        ' values reach the server unchanged and their effect depends on it.
        Dim results() As Object = Me.Invoke("GetRouteStopSchedulingLog", New Object() {maxResults})
        ' The log comes back as a DataSet; reference cast, with no conversion.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetRouteStopSchedulingLogAsync(ByVal maxResults As Integer)
        ' Forwards Nothing as userState together with the same maxResults.
        Me.GetRouteStopSchedulingLogAsync(maxResults, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetRouteStopSchedulingLogAsync(ByVal maxResults As Integer, ByVal userState As Object)
        If (Me.GetRouteStopSchedulingLogOperationCompleted Is Nothing) Then
            Me.GetRouteStopSchedulingLogOperationCompleted = AddressOf Me.OnGetRouteStopSchedulingLogOperationCompleted
        End If
        ' maxResults is boxed into a one-element array; the position must match the parameter list
        ' of GetRouteStopSchedulingLog.
        Me.InvokeAsync("GetRouteStopSchedulingLog", New Object() {maxResults}, Me.GetRouteStopSchedulingLogOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetRouteStopSchedulingLogOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetRouteStopSchedulingLogCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The typed args are built only when a handler is subscribed.
            RaiseEvent GetRouteStopSchedulingLogCompleted(Me, New GetRouteStopSchedulingLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/LoadDriversZones", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function LoadDriversZones(ByVal ZoneID As System.Guid) As System.Data.DataSet
        ' ZoneID is boxed and sent as the only parameter of the request.
        Dim results() As Object = Me.Invoke("LoadDriversZones", New Object() {ZoneID})
        ' Reference cast to DataSet, so a mismatched reply element throws InvalidCastException.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub LoadDriversZonesAsync(ByVal ZoneID As System.Guid)
        ' Forwards Nothing as userState.
        Me.LoadDriversZonesAsync(ZoneID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub LoadDriversZonesAsync(ByVal ZoneID As System.Guid, ByVal userState As Object)
        If (Me.LoadDriversZonesOperationCompleted Is Nothing) Then
            Me.LoadDriversZonesOperationCompleted = AddressOf Me.OnLoadDriversZonesOperationCompleted
        End If
        ' The request starts immediately; the result is delivered through
        ' LoadDriversZonesCompleted.
        Me.InvokeAsync("LoadDriversZones", New Object() {ZoneID}, Me.LoadDriversZonesOperationCompleted, userState)
    End Sub
    
    Private Sub OnLoadDriversZonesOperationCompleted(ByVal arg As Object)
        If (Not (Me.LoadDriversZonesCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The driver-zone DataSet is passed on inside the typed args via Results.
            RaiseEvent LoadDriversZonesCompleted(Me, New LoadDriversZonesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/LoadDriversLastDest", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function LoadDriversLastDest() As System.Data.DataSet
        ' No arguments are sent, so what this returns depends only on server state.
        Dim results() As Object = Me.Invoke("LoadDriversLastDest", New Object(-1) {})
        ' Reference cast; a Nothing element stays Nothing.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub LoadDriversLastDestAsync()
        ' Forwards Nothing as userState.
        Me.LoadDriversLastDestAsync(Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub LoadDriversLastDestAsync(ByVal userState As Object)
        If (Me.LoadDriversLastDestOperationCompleted Is Nothing) Then
            Me.LoadDriversLastDestOperationCompleted = AddressOf Me.OnLoadDriversLastDestOperationCompleted
        End If
        ' An empty argument array, matching the blocking call.
        Me.InvokeAsync("LoadDriversLastDest", New Object(-1) {}, Me.LoadDriversLastDestOperationCompleted, userState)
    End Sub
    
    Private Sub OnLoadDriversLastDestOperationCompleted(ByVal arg As Object)
        If (Not (Me.LoadDriversLastDestCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The typed args hold the raw Results; a handler should check Error first.
            RaiseEvent LoadDriversLastDestCompleted(Me, New LoadDriversLastDestCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetOrders", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetOrders(ByVal orderIds() As System.Guid) As System.Data.DataSet
        ' The whole Guid array is one element of the argument list, matching the single orderIds
        ' parameter. An empty array is sent as-is, with no check on this side.
        Dim results() As Object = Me.Invoke("GetOrders", New Object() {orderIds})
        ' The orders are returned as one DataSet, cast by reference.
        Return CType(results(0),System.Data.DataSet)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetOrdersAsync(ByVal orderIds() As System.Guid)
        ' Forwards Nothing as userState; orderIds is passed through by reference to the same
        ' array.
        Me.GetOrdersAsync(orderIds, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetOrdersAsync(ByVal orderIds() As System.Guid, ByVal userState As Object)
        If (Me.GetOrdersOperationCompleted Is Nothing) Then
            Me.GetOrdersOperationCompleted = AddressOf Me.OnGetOrdersOperationCompleted
        End If
        ' The array is wrapped but not copied, so changing orderIds before the request is
        ' serialized can change what gets sent.
        Me.InvokeAsync("GetOrders", New Object() {orderIds}, Me.GetOrdersOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetOrdersOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetOrdersCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The orders DataSet reaches handlers through the typed args built from Results.
            RaiseEvent GetOrdersCompleted(Me, New GetOrdersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTotalCostByGroup", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTotalCostByGroup(<System.Xml.Serialization.XmlArrayItemAttribute("ArrayOfGuid"),  _
     System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false, NestingLevel:=1)> ByVal orderIdGroups()() As System.Guid) As Decimal()
        ' orderIdGroups is a jagged array. The attributes name each inner array ArrayOfGuid at
        ' nesting level 0 and mark the Guids inside the inner arrays, at level 1, as non-nullable.
        ' The whole jagged array is still a single entry in the argument list.
        Dim results() As Object = Me.Invoke("GetTotalCostByGroup", New Object() {orderIdGroups})
        ' The Decimal array is cast by reference from the reply; Nothing passes through.
        Return CType(results(0),Decimal())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetTotalCostByGroupAsync(ByVal orderIdGroups()() As System.Guid)
        ' Forwards Nothing as userState with the same jagged array.
        Me.GetTotalCostByGroupAsync(orderIdGroups, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetTotalCostByGroupAsync(ByVal orderIdGroups()() As System.Guid, ByVal userState As Object)
        If (Me.GetTotalCostByGroupOperationCompleted Is Nothing) Then
            Me.GetTotalCostByGroupOperationCompleted = AddressOf Me.OnGetTotalCostByGroupOperationCompleted
        End If
        ' Serialization uses the XmlArrayItem attributes on the blocking method, because
        ' InvokeAsync resolves metadata by the same operation name.
        Me.InvokeAsync("GetTotalCostByGroup", New Object() {orderIdGroups}, Me.GetTotalCostByGroupOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTotalCostByGroupOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTotalCostByGroupCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The typed args wrap Results, whose element 0 is the Decimal array.
            RaiseEvent GetTotalCostByGroupCompleted(Me, New GetTotalCostByGroupCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTotalCost", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetTotalCost(ByVal orderIds() As System.Guid) As Decimal
        ' The single orderIds array is sent as one parameter; the server returns one Decimal for
        ' the whole set.
        Dim results() As Object = Me.Invoke("GetTotalCost", New Object() {orderIds})
        ' Decimal conversion from Object; a Nothing element converts to 0 under VB's rules.
        Return CType(results(0),Decimal)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetTotalCostAsync(ByVal orderIds() As System.Guid)
        ' Forwards Nothing as userState.
        Me.GetTotalCostAsync(orderIds, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetTotalCostAsync(ByVal orderIds() As System.Guid, ByVal userState As Object)
        If (Me.GetTotalCostOperationCompleted Is Nothing) Then
            Me.GetTotalCostOperationCompleted = AddressOf Me.OnGetTotalCostOperationCompleted
        End If
        ' Starts the request and returns at once; the total arrives through GetTotalCostCompleted.
        Me.InvokeAsync("GetTotalCost", New Object() {orderIds}, Me.GetTotalCostOperationCompleted, userState)
    End Sub
    
    Private Sub OnGetTotalCostOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetTotalCostCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' The total travels in the typed args via Results, just as in the blocking call.
            RaiseEvent GetTotalCostCompleted(Me, New GetTotalCostCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetCustomerCurrentBalance", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetCustomerCurrentBalance(ByVal customerID As System.Guid) As Decimal
        ' customerID is boxed and sent as the only wrapped parameter.
        Dim results() As Object = Me.Invoke("GetCustomerCurrentBalance", New Object() {customerID})
        ' VB's Object-to-Decimal conversion turns a missing value into 0, so a zero balance and an
        ' empty reply look the same to callers.
        Return CType(results(0),Decimal)
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetCustomerCurrentBalanceAsync(ByVal customerID As System.Guid)
        ' Forwards Nothing as userState.
        Me.GetCustomerCurrentBalanceAsync(customerID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetCustomerCurrentBalanceAsync(ByVal customerID As System.Guid, ByVal userState As Object)
        If (Me.GetCustomerCurrentBalanceOperationCompleted Is Nothing) Then
            ' The cached callback is set up here and reused for every later asynchronous balance
            ' request on this proxy.
            Me.GetCustomerCurrentBalanceOperationCompleted = AddressOf Me.OnGetCustomerCurrentBalanceOperationCompleted
        End If
        ' Returns immediately; the balance is reported only through the completion delegate set
        ' above, never as a return value.
        Me.InvokeAsync("GetCustomerCurrentBalance", New Object() {customerID}, Me.GetCustomerCurrentBalanceOperationCompleted, userState)
    End Sub
    
End Class
End Namespace
