' Acts as a client-side SOAP proxy: each remote operation of the company admin web service gets a
' blocking method and a pair of event-based asynchronous overloads. A blocking call passes the
' operation name and an argument array to the base class's Invoke, which sends the request, waits
' for the reply and returns the reply values in an Object array whose first element is cast to the
' declared return type. An asynchronous call lazily stores a completion delegate in a
' per-operation field, starts the request with InvokeAsync, and later gets called back with
' InvokeCompletedEventArgs. The callback then raises the matching Completed event, only when
' something has subscribed. Option Strict Off permits implicit narrowing and late binding in this
' class, though each result here is still converted with an explicit CType.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexMS
    
    Partial Public Class CompanyAdminService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub MarkCycleAsRanAsync(ByVal BillingScheduleID As String, ByVal lastCycleDate As Date, ByVal userState As Object)
            ' The completion delegate is built on first use and kept in the field, so repeated
            ' asynchronous calls reuse one delegate instead of allocating a new one for every
            ' request.
            If (Me.MarkCycleAsRanOperationCompleted Is Nothing) Then
                Me.MarkCycleAsRanOperationCompleted = AddressOf Me.OnMarkCycleAsRanOperationCompleted
            End If
            ' InvokeAsync returns at once and the request runs in the background; the array holds
            ' the arguments in the order the operation declares them, and userState is returned to
            ' the handler in the event args and can be passed to CancelAsync to cancel this call.
            Me.InvokeAsync("MarkCycleAsRan", New Object() {BillingScheduleID, lastCycleDate}, Me.MarkCycleAsRanOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished MarkCycleAsRan request, whether it succeeded, failed or was
        ''' cancelled; the base class calls it through the delegate stored above, on the context
        ''' captured when the call started, such as a UI thread.
        ''' </summary>
        Private Sub OnMarkCycleAsRanOperationCompleted(ByVal arg As Object)
            ' The hidden backing field of a Visual Basic event is Nothing while no handler is
            ' attached, so the event args are only built when someone is listening and a finished
            ' call with no subscribers is dropped silently.
            If (Not (Me.MarkCycleAsRanCompletedEvent) Is Nothing) Then
                ' The cast holds because InvokeAsync always hands its completion callback an
                ' InvokeCompletedEventArgs, even though the delegate signature only promises an
                ' Object.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The operation returns nothing, so plain AsyncCompletedEventArgs is enough; Error
                ' carries any exception from the call, because asynchronous failures are reported
                ' here rather than thrown to the caller.
                RaiseEvent MarkCycleAsRanCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/MarkCycleAsBilled", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub MarkCycleAsBilled(ByVal CustomerID As String, ByVal EndingDate As Date)
            ' Invoke blocks until the reply arrives; the name string must match the attributed
            ' method so the base class can find its SOAP metadata, and an error reported by the
            ' service is raised here as a SoapException. The reply carries no values, so the
            ' returned array is ignored.
            Me.Invoke("MarkCycleAsBilled", New Object() {CustomerID, EndingDate})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MarkCycleAsBilledAsync(ByVal CustomerID As String, ByVal EndingDate As Date)
            ' Convenience overload for callers that need no per-call state: Nothing becomes the
            ' userState, so the handler cannot tell such calls apart by state.
            Me.MarkCycleAsBilledAsync(CustomerID, EndingDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub MarkCycleAsBilledAsync(ByVal CustomerID As String, ByVal EndingDate As Date, ByVal userState As Object)
            ' Same lazy set-up as for the other operations: the delegate field is filled once,
            ' then shared by every later MarkCycleAsBilled call on this proxy instance.
            If (Me.MarkCycleAsBilledOperationCompleted Is Nothing) Then
                Me.MarkCycleAsBilledOperationCompleted = AddressOf Me.OnMarkCycleAsBilledOperationCompleted
            End If
            ' CustomerID and EndingDate must stay in this order, matching the parameter order of
            ' the blocking MarkCycleAsBilled above.
            Me.InvokeAsync("MarkCycleAsBilled", New Object() {CustomerID, EndingDate}, Me.MarkCycleAsBilledOperationCompleted, userState)
        End Sub
        
        Private Sub OnMarkCycleAsBilledOperationCompleted(ByVal arg As Object)
            If (Not (Me.MarkCycleAsBilledCompletedEvent) Is Nothing) Then
                ' The callback argument is typed as Object, so it is cast back to the args type
                ' the base class actually passes.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Like MarkCycleAsRan, this operation has no return value, so only Error,
                ' Cancelled and UserState are forwarded to subscribers.
                RaiseEvent MarkCycleAsBilledCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDriverPositionHistory", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriverPositionHistory(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date) As Position()
            ' Invoke returns one element per reply value; for this single-result operation,
            ' element 0 holds the deserialized array of Position objects.
            Dim results() As Object = Me.Invoke("GetDriverPositionHistory", New Object() {userID, startDate, endDate})
            ' CType only converts the reference; a reply that held no array would give Nothing, so
            ' callers should be ready for that before indexing.
            Return CType(results(0),Position())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDriverPositionHistoryAsync(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date)
            ' Delegates to the four-argument overload with Nothing as userState, keeping one code
            ' path for starting the request.
            Me.GetDriverPositionHistoryAsync(userID, startDate, endDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDriverPositionHistoryAsync(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date, ByVal userState As Object)
            If (Me.GetDriverPositionHistoryOperationCompleted Is Nothing) Then
                Me.GetDriverPositionHistoryOperationCompleted = AddressOf Me.OnGetDriverPositionHistoryOperationCompleted
            End If
            ' userID, startDate and endDate are sent positionally, so reordering this array would
            ' send values under the wrong parameters.
            Me.InvokeAsync("GetDriverPositionHistory", New Object() {userID, startDate, endDate}, Me.GetDriverPositionHistoryOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDriverPositionHistoryOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDriverPositionHistoryCompletedEvent) Is Nothing) Then
                ' Converts the untyped callback argument so its Results, Error, Cancelled and
                ' UserState can be read.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Unlike the void operations, the typed args receive invokeArgs.Results, the same
                ' Object array a blocking call gets, so a handler can read the Position array
                ' without calling Invoke again.
                RaiseEvent GetDriverPositionHistoryCompleted(Me, New GetDriverPositionHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDriver", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriver(ByVal ID As String) As System.Data.DataSet
            ' The single string ID is wrapped in a one-element array; the reply's first value is
            ' returned as a DataSet.
            Dim results() As Object = Me.Invoke("GetDriver", New Object() {ID})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDriverAsync(ByVal ID As String)
            ' Forwards with no user state; see the two-argument overload for the actual request.
            Me.GetDriverAsync(ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDriverAsync(ByVal ID As String, ByVal userState As Object)
            ' The delegate field for this operation is separate from every other operation's
            ' field, so each operation's completions reach only its own event.
            If (Me.GetDriverOperationCompleted Is Nothing) Then
                Me.GetDriverOperationCompleted = AddressOf Me.OnGetDriverOperationCompleted
            End If
            ' Starts the non-blocking request; the ID passes unchanged, including Nothing, since
            ' no check is made here.
            Me.InvokeAsync("GetDriver", New Object() {ID}, Me.GetDriverOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDriverOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDriverCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args carry invokeArgs.Results so a subscriber can reach the returned
                ' DataSet through them.
                RaiseEvent GetDriverCompleted(Me, New GetDriverCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDriverName", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDriverName(ByVal ID As String) As String
            ' Sends the ID and blocks until the reply arrives; element 0 of the returned array is
            ' the service's string result.
            Dim results() As Object = Me.Invoke("GetDriverName", New Object() {ID})
            ' Casting to String passes Nothing straight through, so an absent name reaches the
            ' caller as Nothing rather than raising an error here.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDriverNameAsync(ByVal ID As String)
            ' Parameterless-state overload; it starts the same request with Nothing as userState.
            Me.GetDriverNameAsync(ID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDriverNameAsync(ByVal ID As String, ByVal userState As Object)
            If (Me.GetDriverNameOperationCompleted Is Nothing) Then
                Me.GetDriverNameOperationCompleted = AddressOf Me.OnGetDriverNameOperationCompleted
            End If
            ' Same name string as the blocking method so InvokeAsync can look up the same SOAP
            ' metadata.
            Me.InvokeAsync("GetDriverName", New Object() {ID}, Me.GetDriverNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDriverNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDriverNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results are forwarded so the handler can take the name string from the typed
                ' event args.
                RaiseEvent GetDriverNameCompleted(Me, New GetDriverNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetNotificationLog", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNotificationLog(ByVal startDate As Date, ByVal endDate As Date) As System.Data.DataSet
            ' startDate and endDate go in that order; the returned first value is cast to a
            ' DataSet.
            Dim results() As Object = Me.Invoke("GetNotificationLog", New Object() {startDate, endDate})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetNotificationLogAsync(ByVal startDate As Date, ByVal endDate As Date)
            ' Forwards to the three-argument overload with Nothing for userState.
            Me.GetNotificationLogAsync(startDate, endDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetNotificationLogAsync(ByVal startDate As Date, ByVal endDate As Date, ByVal userState As Object)
            If (Me.GetNotificationLogOperationCompleted Is Nothing) Then
                Me.GetNotificationLogOperationCompleted = AddressOf Me.OnGetNotificationLogOperationCompleted
            End If
            ' The same two-date array as the blocking call is built here, so both paths send
            ' identical requests.
            Me.InvokeAsync("GetNotificationLog", New Object() {startDate, endDate}, Me.GetNotificationLogOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNotificationLogOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetNotificationLogCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A subscriber receives the DataSet inside the typed args, or the exception in
                ' Error if the call failed.
                RaiseEvent GetNotificationLogCompleted(Me, New GetNotificationLogCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDestination", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDestination(ByVal DestinationID As String) As System.Data.DataSet
            ' Sends the DestinationID string alone and returns the first reply value as a DataSet.
            Dim results() As Object = Me.Invoke("GetDestination", New Object() {DestinationID})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDestinationAsync(ByVal DestinationID As String)
            ' Delegates with Nothing as userState.
            Me.GetDestinationAsync(DestinationID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDestinationAsync(ByVal DestinationID As String, ByVal userState As Object)
            If (Me.GetDestinationOperationCompleted Is Nothing) Then
                Me.GetDestinationOperationCompleted = AddressOf Me.OnGetDestinationOperationCompleted
            End If
            ' Starts the request; results reach OnGetDestinationOperationCompleted through the
            ' delegate stored just above.
            Me.InvokeAsync("GetDestination", New Object() {DestinationID}, Me.GetDestinationOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDestinationOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDestinationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw results in the typed args so the handler can take the DataSet from
                ' them.
                RaiseEvent GetDestinationCompleted(Me, New GetDestinationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleDeliveries", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScheduleDeliveries() As Integer
            ' New Object(-1) {} is an empty array, since an upper bound of -1 means zero elements;
            ' this operation takes no arguments, so an empty array is sent rather than Nothing.
            Dim results() As Object = Me.Invoke("ScheduleDeliveries", New Object(-1) {})
            ' The reply's first value is unboxed to Integer; under Visual Basic rules, CType of
            ' Nothing to Integer would give 0 instead of throwing.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ScheduleDeliveriesAsync()
            ' Passes Nothing as userState to the overload that does the work.
            Me.ScheduleDeliveriesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ScheduleDeliveriesAsync(ByVal userState As Object)
            If (Me.ScheduleDeliveriesOperationCompleted Is Nothing) Then
                Me.ScheduleDeliveriesOperationCompleted = AddressOf Me.OnScheduleDeliveriesOperationCompleted
            End If
            ' Uses the same empty argument array as the blocking call, because the operation takes
            ' no parameters.
            Me.InvokeAsync("ScheduleDeliveries", New Object(-1) {}, Me.ScheduleDeliveriesOperationCompleted, userState)
        End Sub
        
        Private Sub OnScheduleDeliveriesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ScheduleDeliveriesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer result stays inside invokeArgs.Results until the typed args expose
                ' it to the handler.
                RaiseEvent ScheduleDeliveriesCompleted(Me, New ScheduleDeliveriesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleRouteStop", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScheduleRouteStop(ByVal RouteStopID As System.Guid) As Boolean
            ' The Guid is a value type, so placing it in the Object array boxes a copy; later
            ' changes to the caller's variable do not affect the request.
            Dim results() As Object = Me.Invoke("ScheduleRouteStop", New Object() {RouteStopID})
            ' The first reply value is unboxed to Boolean.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ScheduleRouteStopAsync(ByVal RouteStopID As System.Guid)
            ' Forwards the Guid with Nothing for userState.
            Me.ScheduleRouteStopAsync(RouteStopID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ScheduleRouteStopAsync(ByVal RouteStopID As System.Guid, ByVal userState As Object)
            If (Me.ScheduleRouteStopOperationCompleted Is Nothing) Then
                Me.ScheduleRouteStopOperationCompleted = AddressOf Me.OnScheduleRouteStopOperationCompleted
            End If
            ' Builds the same one-element Guid array as the blocking method.
            Me.InvokeAsync("ScheduleRouteStop", New Object() {RouteStopID}, Me.ScheduleRouteStopOperationCompleted, userState)
        End Sub
        
        Private Sub OnScheduleRouteStopOperationCompleted(ByVal arg As Object)
            If (Not (Me.ScheduleRouteStopCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean result is carried in the typed args rather than returned.
                RaiseEvent ScheduleRouteStopCompleted(Me, New ScheduleRouteStopCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleAllRouteStops", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScheduleAllRouteStops() As Integer
            ' No arguments: the empty array again stands for the operation's empty parameter list.
            Dim results() As Object = Me.Invoke("ScheduleAllRouteStops", New Object(-1) {})
            ' Returns the first reply value as an Integer.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ScheduleAllRouteStopsAsync()
            ' Starts the call with no state object.
            Me.ScheduleAllRouteStopsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ScheduleAllRouteStopsAsync(ByVal userState As Object)
            If (Me.ScheduleAllRouteStopsOperationCompleted Is Nothing) Then
                Me.ScheduleAllRouteStopsOperationCompleted = AddressOf Me.OnScheduleAllRouteStopsOperationCompleted
            End If
            ' The request is queued with the shared delegate field; the completion handler below
            ' turns the reply into an event.
            Me.InvokeAsync("ScheduleAllRouteStops", New Object(-1) {}, Me.ScheduleAllRouteStopsOperationCompleted, userState)
        End Sub
        
        Private Sub OnScheduleAllRouteStopsOperationCompleted(ByVal arg As Object)
            If (Not (Me.ScheduleAllRouteStopsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the raw results so subscribers can read the Integer returned by the
                ' service.
                RaiseEvent ScheduleAllRouteStopsCompleted(Me, New ScheduleAllRouteStopsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleSingleRouteStop2", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScheduleSingleRouteStop2() As Boolean
            ' Takes no argument and sends an empty parameter array, unlike ScheduleSingleRouteStop
            ' below, which sends a Guid; the two are separate operations with distinct action
            ' names.
            Dim results() As Object = Me.Invoke("ScheduleSingleRouteStop2", New Object(-1) {})
            ' The Boolean reply is unboxed from element 0.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ScheduleSingleRouteStop2Async()
            ' Delegates with Nothing as userState.
            Me.ScheduleSingleRouteStop2Async(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ScheduleSingleRouteStop2Async(ByVal userState As Object)
            If (Me.ScheduleSingleRouteStop2OperationCompleted Is Nothing) Then
                Me.ScheduleSingleRouteStop2OperationCompleted = AddressOf Me.OnScheduleSingleRouteStop2OperationCompleted
            End If
            ' Must use the exact operation name including the trailing 2, or the base class would
            ' find no matching method metadata.
            Me.InvokeAsync("ScheduleSingleRouteStop2", New Object(-1) {}, Me.ScheduleSingleRouteStop2OperationCompleted, userState)
        End Sub
        
        Private Sub OnScheduleSingleRouteStop2OperationCompleted(ByVal arg As Object)
            If (Not (Me.ScheduleSingleRouteStop2CompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args wrap the Boolean result together with Error, Cancelled and
                ' UserState.
                RaiseEvent ScheduleSingleRouteStop2Completed(Me, New ScheduleSingleRouteStop2CompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleSingleRouteStop", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScheduleSingleRouteStop(ByVal RouteStopID As System.Guid) As Boolean
            ' Sends the RouteStopID Guid and blocks until the service replies.
            Dim results() As Object = Me.Invoke("ScheduleSingleRouteStop", New Object() {RouteStopID})
            ' Returns the service's Boolean answer unboxed from element 0.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ScheduleSingleRouteStopAsync(ByVal RouteStopID As System.Guid)
            ' Forwards with no user state.
            Me.ScheduleSingleRouteStopAsync(RouteStopID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ScheduleSingleRouteStopAsync(ByVal RouteStopID As System.Guid, ByVal userState As Object)
            If (Me.ScheduleSingleRouteStopOperationCompleted Is Nothing) Then
                Me.ScheduleSingleRouteStopOperationCompleted = AddressOf Me.OnScheduleSingleRouteStopOperationCompleted
            End If
            ' Starts the asynchronous request with the same one-element Guid array as the blocking
            ' call.
            Me.InvokeAsync("ScheduleSingleRouteStop", New Object() {RouteStopID}, Me.ScheduleSingleRouteStopOperationCompleted, userState)
        End Sub
        
        Private Sub OnScheduleSingleRouteStopOperationCompleted(ByVal arg As Object)
            If (Not (Me.ScheduleSingleRouteStopCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes Results so the handler can read the Boolean outcome.
                RaiseEvent ScheduleSingleRouteStopCompleted(Me, New ScheduleSingleRouteStopCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleSingleRouteStopOnDate", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ScheduleSingleRouteStopOnDate(ByVal RouteStopID As System.Guid, ByVal ScheduleOnUtc As Date, ByVal AdvanceLastRunDate As Boolean) As Boolean
            ' Three values go positionally: the Guid, the date and the Boolean flag. The Date is
            ' serialized as given, and its Kind decides whether an offset or Z is written, so a
            ' value built as Local time is sent as local, not converted to UTC here.
            Dim results() As Object = Me.Invoke("ScheduleSingleRouteStopOnDate", New Object() {RouteStopID, ScheduleOnUtc, AdvanceLastRunDate})
            ' The Boolean result is unboxed from the first reply element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ScheduleSingleRouteStopOnDateAsync(ByVal RouteStopID As System.Guid, ByVal ScheduleOnUtc As Date, ByVal AdvanceLastRunDate As Boolean)
            ' Supplies Nothing as userState to the full overload.
            Me.ScheduleSingleRouteStopOnDateAsync(RouteStopID, ScheduleOnUtc, AdvanceLastRunDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ScheduleSingleRouteStopOnDateAsync(ByVal RouteStopID As System.Guid, ByVal ScheduleOnUtc As Date, ByVal AdvanceLastRunDate As Boolean, ByVal userState As Object)
            If (Me.ScheduleSingleRouteStopOnDateOperationCompleted Is Nothing) Then
                Me.ScheduleSingleRouteStopOnDateOperationCompleted = AddressOf Me.OnScheduleSingleRouteStopOnDateOperationCompleted
            End If
            ' The three-element array must keep RouteStopID, ScheduleOnUtc, AdvanceLastRunDate in
            ' this order to match the blocking method.
            Me.InvokeAsync("ScheduleSingleRouteStopOnDate", New Object() {RouteStopID, ScheduleOnUtc, AdvanceLastRunDate}, Me.ScheduleSingleRouteStopOnDateOperationCompleted, userState)
        End Sub
        
        Private Sub OnScheduleSingleRouteStopOnDateOperationCompleted(ByVal arg As Object)
            If (Not (Me.ScheduleSingleRouteStopOnDateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers get the Boolean result through the typed args; when Error is set,
                ' the result should not be relied on.
                RaiseEvent ScheduleSingleRouteStopOnDateCompleted(Me, New ScheduleSingleRouteStopOnDateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GenerateTrackingNumber", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateTrackingNumber() As String
            ' No arguments are sent; the reply's first value is returned as a String.
            Dim results() As Object = Me.Invoke("GenerateTrackingNumber", New Object(-1) {})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GenerateTrackingNumberAsync()
            ' Forwards with Nothing as userState.
            Me.GenerateTrackingNumberAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GenerateTrackingNumberAsync(ByVal userState As Object)
            If (Me.GenerateTrackingNumberOperationCompleted Is Nothing) Then
                Me.GenerateTrackingNumberOperationCompleted = AddressOf Me.OnGenerateTrackingNumberOperationCompleted
            End If
            ' Empty parameter array, matching the blocking call.
            Me.InvokeAsync("GenerateTrackingNumber", New Object(-1) {}, Me.GenerateTrackingNumberOperationCompleted, userState)
        End Sub
        
        Private Sub OnGenerateTrackingNumberOperationCompleted(ByVal arg As Object)
            If (Not (Me.GenerateTrackingNumberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned string is passed on to the handler inside the typed args.
                RaiseEvent GenerateTrackingNumberCompleted(Me, New GenerateTrackingNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GenerateTrackingNumberWithC"& _ 
            "ontext", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GenerateTrackingNumberWithContext(ByVal context As TrackingNumberGenerationContext) As String
            ' The context object goes in as the single argument and the XML serializer writes its
            ' public members into the request body; passing Nothing sends the element with no
            ' content rather than failing here.
            Dim results() As Object = Me.Invoke("GenerateTrackingNumberWithContext", New Object() {context})
            ' Returns element 0 of the reply as a String.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GenerateTrackingNumberWithContextAsync(ByVal context As TrackingNumberGenerationContext)
            ' Forwards the context with no user state.
            Me.GenerateTrackingNumberWithContextAsync(context, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GenerateTrackingNumberWithContextAsync(ByVal context As TrackingNumberGenerationContext, ByVal userState As Object)
            If (Me.GenerateTrackingNumberWithContextOperationCompleted Is Nothing) Then
                Me.GenerateTrackingNumberWithContextOperationCompleted = AddressOf Me.OnGenerateTrackingNumberWithContextOperationCompleted
            End If
            ' The same context reference is placed in the array; it is serialized when the request
            ' is sent, so the caller should not change it while the call is pending.
            Me.InvokeAsync("GenerateTrackingNumberWithContext", New Object() {context}, Me.GenerateTrackingNumberWithContextOperationCompleted, userState)
        End Sub
        
        Private Sub OnGenerateTrackingNumberWithContextOperationCompleted(ByVal arg As Object)
            If (Not (Me.GenerateTrackingNumberWithContextCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards Results so the handler can read the generated string.
                RaiseEvent GenerateTrackingNumberWithContextCompleted(Me, New GenerateTrackingNumberWithContextCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetSequentialTrackingNumber"& _ 
            "", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetSequentialTrackingNumber() As Long
            ' No arguments; the reply value is unboxed to a 64-bit Long.
            Dim results() As Object = Me.Invoke("GetSequentialTrackingNumber", New Object(-1) {})
            ' CType unboxes the first reply element to Long.
            Return CType(results(0),Long)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetSequentialTrackingNumberAsync()
            ' Starts the call with Nothing as userState.
            Me.GetSequentialTrackingNumberAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetSequentialTrackingNumberAsync(ByVal userState As Object)
            If (Me.GetSequentialTrackingNumberOperationCompleted Is Nothing) Then
                Me.GetSequentialTrackingNumberOperationCompleted = AddressOf Me.OnGetSequentialTrackingNumberOperationCompleted
            End If
            ' Starts the request with an empty parameter array and the shared completion delegate.
            Me.InvokeAsync("GetSequentialTrackingNumber", New Object(-1) {}, Me.GetSequentialTrackingNumberOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetSequentialTrackingNumberOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetSequentialTrackingNumberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed args expose the Long result, or the exception in Error if the call
                ' failed.
                RaiseEvent GetSequentialTrackingNumberCompleted(Me, New GetSequentialTrackingNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
