' Client-side proxy methods that send SOAP calls to a remote web service for activity logging,
' download counting, support tickets, account cancellation, route planning, web portal files,
' company lookup and geocoding-failure checks. Most operations come as a blocking method plus two
' Async overloads. The blocking method calls Invoke and casts the first result. The short Async
' overload forwards to the long one with a Nothing user state. The long one creates its completion
' callback on first use and then calls InvokeAsync, which returns at once. When the call finishes,
' the base class calls that private callback, which raises the operation's completed event, but
' only if a handler is attached.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService
    
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub LogActivityAsync(ByVal ProgramType As Integer, ByVal CompanyID As String, ByVal UserID As System.Guid, ByVal UserName As String, ByVal UserFullName As String, ByVal LoggedInNow As Boolean, ByVal TotalTimeInSeconds As Long, ByVal ProgramVersion As String)
            ' Nothing as the user state means the completed event cannot tell this call apart from
            ' other LogActivity calls on the same proxy. Use the longer overload when several
            ' calls may be in flight and the handler must match results to requests.
            Me.LogActivityAsync(ProgramType, CompanyID, UserID, UserName, UserFullName, LoggedInNow, TotalTimeInSeconds, ProgramVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LogActivityAsync(ByVal ProgramType As Integer, ByVal CompanyID As String, ByVal UserID As System.Guid, ByVal UserName As String, ByVal UserFullName As String, ByVal LoggedInNow As Boolean, ByVal TotalTimeInSeconds As Long, ByVal ProgramVersion As String, ByVal userState As Object)
            ' The delegate is created only on the first async call and then reused. Every later
            ' LogActivity async call on this instance completes through the same
            ' OnLogActivityOperationCompleted method.
            If (Me.LogActivityOperationCompleted Is Nothing) Then
                Me.LogActivityOperationCompleted = AddressOf Me.OnLogActivityOperationCompleted
            End If
            ' The argument array is positional. Its eight values must stay in the order the
            ' service operation expects, because the protocol pairs them with parameter elements
            ' by index when it writes the wrapped request body. Failures do not throw here; they
            ' arrive later in the Error property of the event args.
            Me.InvokeAsync("LogActivity", New Object() {ProgramType, CompanyID, UserID, UserName, UserFullName, LoggedInNow, TotalTimeInSeconds, ProgramVersion}, Me.LogActivityOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the protocol base class when a LogActivity call has finished. The Object
        ''' argument is the InvokeCompletedEventArgs that InvokeAsync produced, which is why the
        ''' cast below is needed.
        ''' </summary>
        Private Sub OnLogActivityOperationCompleted(ByVal arg As Object)
            ' LogActivityCompletedEvent is the hidden delegate field that Visual Basic generates
            ' for the LogActivityCompleted event. When it is Nothing, no handler is attached and
            ' the outcome, including any error, is dropped without notice.
            If (Not (Me.LogActivityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' LogActivity returns no value, so the plain AsyncCompletedEventArgs carries only
                ' the error, the cancellation flag and the caller's user state. invokeArgs.Results
                ' is not passed on.
                RaiseEvent LogActivityCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/LogActivityByClient", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LogActivityByClient(ByVal ProgramType As Integer, ByVal CompanyID As String, ByVal UserID As System.Guid, ByVal UserName As String, ByVal UserFullName As String, ByVal LoggedInNow As Boolean, ByVal TotalTimeInSeconds As Long, ByVal ProgramVersion As String, ByVal ClientID As System.Guid, ByVal DeviceName As String, ByVal IPAddress As String)
            ' This blocking call waits for the HTTP response, and a SOAP fault or transport
            ' failure surfaces as an exception in the caller. The eleven values are the
            ' LogActivity eight plus ClientID, DeviceName and IPAddress, and they must stay in
            ' signature order. The array that Invoke returns is discarded because the operation
            ' has no result.
            Me.Invoke("LogActivityByClient", New Object() {ProgramType, CompanyID, UserID, UserName, UserFullName, LoggedInNow, TotalTimeInSeconds, ProgramVersion, ClientID, DeviceName, IPAddress})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LogActivityByClientAsync(ByVal ProgramType As Integer, ByVal CompanyID As String, ByVal UserID As System.Guid, ByVal UserName As String, ByVal UserFullName As String, ByVal LoggedInNow As Boolean, ByVal TotalTimeInSeconds As Long, ByVal ProgramVersion As String, ByVal ClientID As System.Guid, ByVal DeviceName As String, ByVal IPAddress As String)
            ' Forwards with Nothing as the user state, so concurrent completions of this operation
            ' cannot be told apart by state.
            Me.LogActivityByClientAsync(ProgramType, CompanyID, UserID, UserName, UserFullName, LoggedInNow, TotalTimeInSeconds, ProgramVersion, ClientID, DeviceName, IPAddress, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LogActivityByClientAsync(ByVal ProgramType As Integer, ByVal CompanyID As String, ByVal UserID As System.Guid, ByVal UserName As String, ByVal UserFullName As String, ByVal LoggedInNow As Boolean, ByVal TotalTimeInSeconds As Long, ByVal ProgramVersion As String, ByVal ClientID As System.Guid, ByVal DeviceName As String, ByVal IPAddress As String, ByVal userState As Object)
            ' This callback field is separate from the LogActivity one, so completions of the two
            ' logging operations are routed to their own events and never mix.
            If (Me.LogActivityByClientOperationCompleted Is Nothing) Then
                Me.LogActivityByClientOperationCompleted = AddressOf Me.OnLogActivityByClientOperationCompleted
            End If
            ' The same eleven values as the blocking version, in the same order, are queued for a
            ' background request. Control returns before any network I/O finishes.
            Me.InvokeAsync("LogActivityByClient", New Object() {ProgramType, CompanyID, UserID, UserName, UserFullName, LoggedInNow, TotalTimeInSeconds, ProgramVersion, ClientID, DeviceName, IPAddress}, Me.LogActivityByClientOperationCompleted, userState)
        End Sub
        
        Private Sub OnLogActivityByClientOperationCompleted(ByVal arg As Object)
            ' With no subscriber on LogActivityByClientCompleted, a failed log call raises
            ' nothing, and neither the synchronous caller nor anyone else sees the error.
            If (Not (Me.LogActivityByClientCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied one to one from the protocol's args
                ' into the public event args.
                RaiseEvent LogActivityByClientCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/IncrementDownloadCount", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub IncrementDownloadCount(ByVal ProgramID As Integer)
            ' The single ProgramID is wrapped in a one-element array. The response has no return
            ' value, so the object array that Invoke returns is ignored.
            Me.Invoke("IncrementDownloadCount", New Object() {ProgramID})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub IncrementDownloadCountAsync(ByVal ProgramID As Integer)
            ' Passes Nothing through as the user state; the completed event will report UserState
            ' as Nothing.
            Me.IncrementDownloadCountAsync(ProgramID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub IncrementDownloadCountAsync(ByVal ProgramID As Integer, ByVal userState As Object)
            ' The callback is created at most once per proxy instance. A second call reuses the
            ' existing delegate and skips the assignment.
            If (Me.IncrementDownloadCountOperationCompleted Is Nothing) Then
                Me.IncrementDownloadCountOperationCompleted = AddressOf Me.OnIncrementDownloadCountOperationCompleted
            End If
            ' The same one-element argument array as the blocking call, handed to InvokeAsync
            ' together with the cached callback and the caller's state.
            Me.InvokeAsync("IncrementDownloadCount", New Object() {ProgramID}, Me.IncrementDownloadCountOperationCompleted, userState)
        End Sub
        
        Private Sub OnIncrementDownloadCountOperationCompleted(ByVal arg As Object)
            If (Not (Me.IncrementDownloadCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A void operation, so the event gets only the error, cancellation and state, with
                ' no result payload.
                RaiseEvent IncrementDownloadCountCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/TicketList", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TicketList(ByVal AccountID As System.Guid) As System.Data.DataSet
            ' Invoke returns the decoded response parts as an object array. With one return value
            ' and no out parameters, the DataSet is at index 0.
            Dim results() As Object = Me.Invoke("TicketList", New Object() {AccountID})
            ' CType to a reference type leaves a Nothing result as Nothing. A value of any other
            ' type throws InvalidCastException.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TicketListAsync(ByVal AccountID As System.Guid)
            ' Forwards to the two-argument overload with a Nothing user state.
            Me.TicketListAsync(AccountID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TicketListAsync(ByVal AccountID As System.Guid, ByVal userState As Object)
            ' This callback is cached per instance, like the other operations, so concurrent
            ' TicketList calls all finish through OnTicketListOperationCompleted.
            If (Me.TicketListOperationCompleted Is Nothing) Then
                Me.TicketListOperationCompleted = AddressOf Me.OnTicketListOperationCompleted
            End If
            ' AccountID is the only argument. The DataSet result reaches the caller later, through
            ' the completed event, not through a return value.
            Me.InvokeAsync("TicketList", New Object() {AccountID}, Me.TicketListOperationCompleted, userState)
        End Sub
        
        Private Sub OnTicketListOperationCompleted(ByVal arg As Object)
            If (Not (Me.TicketListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Unlike the void operations, the raw Results array is passed to
                ' TicketListCompletedEventArgs so a handler can reach the DataSet. Error travels
                ' with it, so a handler should check Error and Cancelled before using the result.
                RaiseEvent TicketListCompleted(Me, New TicketListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/TicketSchema", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TicketSchema() As System.Data.DataSet
            ' New Object(-1) {} declares an array whose upper bound is -1, which means zero
            ' elements, because TicketSchema takes no parameters. An empty array is what the
            ' protocol receives here, not Nothing.
            Dim results() As Object = Me.Invoke("TicketSchema", New Object(-1) {})
            ' The schema DataSet is read from index 0 of the response array and cast the same way
            ' as in TicketList.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TicketSchemaAsync()
            ' The parameterless operation needs only the user state, and this overload supplies
            ' Nothing.
            Me.TicketSchemaAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TicketSchemaAsync(ByVal userState As Object)
            If (Me.TicketSchemaOperationCompleted Is Nothing) Then
                Me.TicketSchemaOperationCompleted = AddressOf Me.OnTicketSchemaOperationCompleted
            End If
            ' The empty argument array is used again so the asynchronous request body matches the
            ' blocking one.
            Me.InvokeAsync("TicketSchema", New Object(-1) {}, Me.TicketSchemaOperationCompleted, userState)
        End Sub
        
        Private Sub OnTicketSchemaOperationCompleted(ByVal arg As Object)
            If (Not (Me.TicketSchemaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array holding the schema DataSet goes to
                ' TicketSchemaCompletedEventArgs along with the error and state.
                RaiseEvent TicketSchemaCompleted(Me, New TicketSchemaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/TicketDetail", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TicketDetail(ByVal AccountID As System.Guid, ByVal TicketID As System.Guid) As System.Data.DataSet
            ' The two GUIDs are sent in the order AccountID, then TicketID. Both have the same
            ' type, so swapping them would still compile but would send each value in the other's
            ' place.
            Dim results() As Object = Me.Invoke("TicketDetail", New Object() {AccountID, TicketID})
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TicketDetailAsync(ByVal AccountID As System.Guid, ByVal TicketID As System.Guid)
            ' Forwards both GUIDs unchanged, with Nothing as the user state.
            Me.TicketDetailAsync(AccountID, TicketID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TicketDetailAsync(ByVal AccountID As System.Guid, ByVal TicketID As System.Guid, ByVal userState As Object)
            If (Me.TicketDetailOperationCompleted Is Nothing) Then
                Me.TicketDetailOperationCompleted = AddressOf Me.OnTicketDetailOperationCompleted
            End If
            ' The array order matches the blocking TicketDetail call, so both paths produce the
            ' same request.
            Me.InvokeAsync("TicketDetail", New Object() {AccountID, TicketID}, Me.TicketDetailOperationCompleted, userState)
        End Sub
        
        Private Sub OnTicketDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.TicketDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array is passed on so the handler can obtain the detail DataSet.
                RaiseEvent TicketDetailCompleted(Me, New TicketDetailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/TicketAdd", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub TicketAdd(ByVal ds As System.Data.DataSet)
            ' The whole DataSet is serialized into the request as literal XML, so its size sets
            ' the size of the request. Nothing comes back, so the result array is dropped.
            Me.Invoke("TicketAdd", New Object() {ds})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TicketAddAsync(ByVal ds As System.Data.DataSet)
            ' Forwards the same DataSet reference with a Nothing user state.
            Me.TicketAddAsync(ds, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TicketAddAsync(ByVal ds As System.Data.DataSet, ByVal userState As Object)
            If (Me.TicketAddOperationCompleted Is Nothing) Then
                Me.TicketAddOperationCompleted = AddressOf Me.OnTicketAddOperationCompleted
            End If
            ' The DataSet is serialized when the queued request is written, so changes the caller
            ' makes to it before then may be included in what is sent.
            Me.InvokeAsync("TicketAdd", New Object() {ds}, Me.TicketAddOperationCompleted, userState)
        End Sub
        
        Private Sub OnTicketAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.TicketAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A void operation, so only the status fields are reported to the handler.
                RaiseEvent TicketAddCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/TicketAddDetail", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub TicketAddDetail(ByVal ds As System.Data.DataSet)
            ' This call has the same shape as TicketAdd but targets the TicketAddDetail operation.
            ' Only the operation name differs, so a wrong name string would silently call the
            ' other operation.
            Me.Invoke("TicketAddDetail", New Object() {ds})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TicketAddDetailAsync(ByVal ds As System.Data.DataSet)
            ' Forwards with a Nothing user state.
            Me.TicketAddDetailAsync(ds, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TicketAddDetailAsync(ByVal ds As System.Data.DataSet, ByVal userState As Object)
            If (Me.TicketAddDetailOperationCompleted Is Nothing) Then
                Me.TicketAddDetailOperationCompleted = AddressOf Me.OnTicketAddDetailOperationCompleted
            End If
            ' The argument array holds the one DataSet, and the callback is cached on first use.
            Me.InvokeAsync("TicketAddDetail", New Object() {ds}, Me.TicketAddDetailOperationCompleted, userState)
        End Sub
        
        Private Sub OnTicketAddDetailOperationCompleted(ByVal arg As Object)
            If (Not (Me.TicketAddDetailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' TicketAddDetail has no return value, so the event carries only the error,
                ' cancellation and state.
                RaiseEvent TicketAddDetailCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetServerUTCTime", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetServerUTCTime() As Long
            ' A parameterless call, so an empty argument array is sent and the response holds a
            ' single Long.
            Dim results() As Object = Me.Invoke("GetServerUTCTime", New Object(-1) {})
            ' CType(Nothing, Long) yields 0 in Visual Basic, so a missing result would read as 0
            ' rather than raise an error.
            Return CType(results(0),Long)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetServerUTCTimeAsync()
            ' Forwards with Nothing as the user state.
            Me.GetServerUTCTimeAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetServerUTCTimeAsync(ByVal userState As Object)
            If (Me.GetServerUTCTimeOperationCompleted Is Nothing) Then
                Me.GetServerUTCTimeOperationCompleted = AddressOf Me.OnGetServerUTCTimeOperationCompleted
            End If
            ' Queues the parameterless request. The server time arrives later in
            ' GetServerUTCTimeCompletedEventArgs, not as a return value.
            Me.InvokeAsync("GetServerUTCTime", New Object(-1) {}, Me.GetServerUTCTimeOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetServerUTCTimeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetServerUTCTimeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array is passed along so the handler can extract the Long from it.
                RaiseEvent GetServerUTCTimeCompleted(Me, New GetServerUTCTimeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SendCancellationRequest", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendCancellationRequest(ByVal accountID As System.Guid, ByVal companyID As String, ByVal author As String, ByVal comments As String)
            ' Four values are sent in the order accountID, companyID, author, comments. Three of
            ' them are strings, so an array built in the wrong order would not be caught by the
            ' compiler.
            Me.Invoke("SendCancellationRequest", New Object() {accountID, companyID, author, comments})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendCancellationRequestAsync(ByVal accountID As System.Guid, ByVal companyID As String, ByVal author As String, ByVal comments As String)
            ' Forwards all four values in the same order, with Nothing as the user state.
            Me.SendCancellationRequestAsync(accountID, companyID, author, comments, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendCancellationRequestAsync(ByVal accountID As System.Guid, ByVal companyID As String, ByVal author As String, ByVal comments As String, ByVal userState As Object)
            If (Me.SendCancellationRequestOperationCompleted Is Nothing) Then
                Me.SendCancellationRequestOperationCompleted = AddressOf Me.OnSendCancellationRequestOperationCompleted
            End If
            ' Uses the same positional array as the blocking call. Any failure is reported only
            ' through the completed event.
            Me.InvokeAsync("SendCancellationRequest", New Object() {accountID, companyID, author, comments}, Me.SendCancellationRequestOperationCompleted, userState)
        End Sub
        
        Private Sub OnSendCancellationRequestOperationCompleted(ByVal arg As Object)
            If (Not (Me.SendCancellationRequestCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No result is returned, so the event gets only the status fields.
                RaiseEvent SendCancellationRequestCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/WithdrawAccountCancellation", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub WithdrawAccountCancellation(ByVal accountID As System.Guid)
            ' Only the account GUID is sent, and the operation returns nothing.
            Me.Invoke("WithdrawAccountCancellation", New Object() {accountID})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WithdrawAccountCancellationAsync(ByVal accountID As System.Guid)
            ' Forwards with a Nothing user state.
            Me.WithdrawAccountCancellationAsync(accountID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub WithdrawAccountCancellationAsync(ByVal accountID As System.Guid, ByVal userState As Object)
            If (Me.WithdrawAccountCancellationOperationCompleted Is Nothing) Then
                Me.WithdrawAccountCancellationOperationCompleted = AddressOf Me.OnWithdrawAccountCancellationOperationCompleted
            End If
            ' The request is queued with the cached callback. The caller's state comes back
            ' unchanged in the event args.
            Me.InvokeAsync("WithdrawAccountCancellation", New Object() {accountID}, Me.WithdrawAccountCancellationOperationCompleted, userState)
        End Sub
        
        Private Sub OnWithdrawAccountCancellationOperationCompleted(ByVal arg As Object)
            If (Not (Me.WithdrawAccountCancellationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when a handler is subscribed to
                ' WithdrawAccountCancellationCompleted.
                RaiseEvent WithdrawAccountCancellationCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/RouteOptimization", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RouteOptimization(ByVal accountID As System.Guid, ByVal userID As System.Guid, ByVal stops() As RouteStop, ByVal homeLatitude As String, ByVal homeLongitude As String) As RouteStopOptimized
            ' stops travels as a serialized array of RouteStop elements. The home coordinates are
            ' passed as strings, so whatever text the caller supplies is sent as is, without
            ' numeric formatting by this proxy.
            Dim results() As Object = Me.Invoke("RouteOptimization", New Object() {accountID, userID, stops, homeLatitude, homeLongitude})
            ' The optimized route object is read from index 0 of the response. A Nothing result
            ' stays Nothing.
            Return CType(results(0),RouteStopOptimized)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RouteOptimizationAsync(ByVal accountID As System.Guid, ByVal userID As System.Guid, ByVal stops() As RouteStop, ByVal homeLatitude As String, ByVal homeLongitude As String)
            ' Forwards all five arguments, including the same stops array reference, with a
            ' Nothing user state.
            Me.RouteOptimizationAsync(accountID, userID, stops, homeLatitude, homeLongitude, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RouteOptimizationAsync(ByVal accountID As System.Guid, ByVal userID As System.Guid, ByVal stops() As RouteStop, ByVal homeLatitude As String, ByVal homeLongitude As String, ByVal userState As Object)
            If (Me.RouteOptimizationOperationCompleted Is Nothing) Then
                Me.RouteOptimizationOperationCompleted = AddressOf Me.OnRouteOptimizationOperationCompleted
            End If
            ' The argument order accountID, userID, stops, homeLatitude, homeLongitude must match
            ' the blocking call, because both GUIDs and both coordinate strings share a type and
            ' could be swapped without a compile error.
            Me.InvokeAsync("RouteOptimization", New Object() {accountID, userID, stops, homeLatitude, homeLongitude}, Me.RouteOptimizationOperationCompleted, userState)
        End Sub
        
        Private Sub OnRouteOptimizationOperationCompleted(ByVal arg As Object)
            If (Not (Me.RouteOptimizationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array goes to RouteOptimizationCompletedEventArgs so the handler can
                ' reach the RouteStopOptimized value.
                RaiseEvent RouteOptimizationCompleted(Me, New RouteOptimizationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetRoute", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetRoute(ByVal accountID As System.Guid, ByVal userID As System.Guid, ByVal routeJson As String, ByVal vehicleJson As String, ByVal distanceUnit As Integer) As String
            ' routeJson and vehicleJson are plain text to this proxy. They are sent as string
            ' elements and not parsed or checked here, and distanceUnit is passed through as an
            ' integer.
            Dim results() As Object = Me.Invoke("GetRoute", New Object() {accountID, userID, routeJson, vehicleJson, distanceUnit})
            ' The response string at index 0 is returned unchanged. The caller is left to
            ' interpret it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetRouteAsync(ByVal accountID As System.Guid, ByVal userID As System.Guid, ByVal routeJson As String, ByVal vehicleJson As String, ByVal distanceUnit As Integer)
            ' Forwards the five values with Nothing as the user state.
            Me.GetRouteAsync(accountID, userID, routeJson, vehicleJson, distanceUnit, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetRouteAsync(ByVal accountID As System.Guid, ByVal userID As System.Guid, ByVal routeJson As String, ByVal vehicleJson As String, ByVal distanceUnit As Integer, ByVal userState As Object)
            If (Me.GetRouteOperationCompleted Is Nothing) Then
                Me.GetRouteOperationCompleted = AddressOf Me.OnGetRouteOperationCompleted
            End If
            ' The argument order matches the blocking GetRoute call. The returned string reaches
            ' the handler through the Results array.
            Me.InvokeAsync("GetRoute", New Object() {accountID, userID, routeJson, vehicleJson, distanceUnit}, Me.GetRouteOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetRouteOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetRouteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the Results array on so the handler can read the returned string.
                RaiseEvent GetRouteCompleted(Me, New GetRouteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetWebPortalDefaultFiles", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetWebPortalDefaultFiles() As String()
            ' A parameterless request whose response holds a string array at index 0.
            Dim results() As Object = Me.Invoke("GetWebPortalDefaultFiles", New Object(-1) {})
            ' CType to String() works only if the deserialized value is a string array or Nothing.
            ' Any other type throws InvalidCastException.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetWebPortalDefaultFilesAsync()
            ' Forwards with a Nothing user state.
            Me.GetWebPortalDefaultFilesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetWebPortalDefaultFilesAsync(ByVal userState As Object)
            If (Me.GetWebPortalDefaultFilesOperationCompleted Is Nothing) Then
                Me.GetWebPortalDefaultFilesOperationCompleted = AddressOf Me.OnGetWebPortalDefaultFilesOperationCompleted
            End If
            ' Sends the same empty argument array as the blocking method.
            Me.InvokeAsync("GetWebPortalDefaultFiles", New Object(-1) {}, Me.GetWebPortalDefaultFilesOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetWebPortalDefaultFilesOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetWebPortalDefaultFilesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The file list reaches the handler through the Results array passed to the typed
                ' event args.
                RaiseEvent GetWebPortalDefaultFilesCompleted(Me, New GetWebPortalDefaultFilesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SetWebPortalFiles", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetWebPortalFiles(ByVal virtualPath As String, ByVal contents As String)
            ' virtualPath and contents are two strings sent in that order. Swapping them compiles
            ' but sends each value in the other's place.
            Me.Invoke("SetWebPortalFiles", New Object() {virtualPath, contents})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetWebPortalFilesAsync(ByVal virtualPath As String, ByVal contents As String)
            ' Forwards both strings with Nothing as the user state.
            Me.SetWebPortalFilesAsync(virtualPath, contents, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SetWebPortalFilesAsync(ByVal virtualPath As String, ByVal contents As String, ByVal userState As Object)
            If (Me.SetWebPortalFilesOperationCompleted Is Nothing) Then
                Me.SetWebPortalFilesOperationCompleted = AddressOf Me.OnSetWebPortalFilesOperationCompleted
            End If
            ' Queues the upload of the contents. No return value is expected.
            Me.InvokeAsync("SetWebPortalFiles", New Object() {virtualPath, contents}, Me.SetWebPortalFilesOperationCompleted, userState)
        End Sub
        
        Private Sub OnSetWebPortalFilesOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetWebPortalFilesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the error, cancellation and state are reported, because the operation
                ' returns nothing.
                RaiseEvent SetWebPortalFilesCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CompanyIDFromDBName", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CompanyIDFromDBName(ByVal key As String, ByVal databaseName As String) As String
            ' The key and databaseName strings are sent in that order, and the response string is
            ' at index 0.
            Dim results() As Object = Me.Invoke("CompanyIDFromDBName", New Object() {key, databaseName})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CompanyIDFromDBNameAsync(ByVal key As String, ByVal databaseName As String)
            ' Forwards both strings with a Nothing user state.
            Me.CompanyIDFromDBNameAsync(key, databaseName, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CompanyIDFromDBNameAsync(ByVal key As String, ByVal databaseName As String, ByVal userState As Object)
            If (Me.CompanyIDFromDBNameOperationCompleted Is Nothing) Then
                Me.CompanyIDFromDBNameOperationCompleted = AddressOf Me.OnCompanyIDFromDBNameOperationCompleted
            End If
            ' The positional order key, databaseName must match the blocking call so both paths
            ' send the same request.
            Me.InvokeAsync("CompanyIDFromDBName", New Object() {key, databaseName}, Me.CompanyIDFromDBNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnCompanyIDFromDBNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.CompanyIDFromDBNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array carrying the returned string goes to
                ' CompanyIDFromDBNameCompletedEventArgs.
                RaiseEvent CompanyIDFromDBNameCompleted(Me, New CompanyIDFromDBNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AddressLoggedAsGeocodingFailure", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AddressLoggedAsGeocodingFailure(ByVal key As String, ByVal address As String) As Boolean
            ' The key and address are sent in that order, and the Boolean answer is read from
            ' index 0 of the response.
            Dim results() As Object = Me.Invoke("AddressLoggedAsGeocodingFailure", New Object() {key, address})
            ' CType of Nothing to Boolean gives False, so a missing result would read the same as
            ' a negative answer.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub AddressLoggedAsGeocodingFailureAsync(ByVal key As String, ByVal address As String)
            ' Like the other short overloads, this one forwards with Nothing as the user state.
            ' Concurrent completions of this operation therefore cannot be told apart by their
            ' state.
            Me.AddressLoggedAsGeocodingFailureAsync(key, address, Nothing)
        End Sub
        
    End Class
    
End Namespace
