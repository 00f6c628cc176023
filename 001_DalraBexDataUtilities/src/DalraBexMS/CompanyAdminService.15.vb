' Client-side SOAP calls for a company administration web service, with each remote operation
' offered three ways: a blocking function, a short Async overload, and a full Async overload that
' takes a userState. The blocking function passes the operation name and an Object array of
' arguments to the inherited Invoke, then casts the first result. The Async pair registers a
' cached completion delegate once and passes the same array to InvokeAsync. When that call ends,
' the matching private On…OperationCompleted handler unpacks the InvokeCompletedEventArgs and
' raises the public Completed event, but only if something is subscribed. The per-operation
' delegate fields and event backing fields are the only shared state, so a handler must be
' attached to the Completed event before the async call finishes, or its outcome is lost.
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
        
        ''' <summary>
        ''' Runs when an UpdateUserPosition async call ends. The argument is typed Object because
        ''' InvokeAsync calls it through a SendOrPostCallback. Completion is posted through the
        ''' SynchronizationContext captured when InvokeAsync was called, so in a UI application the
        ''' subscribers run on the UI thread.
        ''' </summary>
        Private Sub OnUpdateUserPositionOperationCompleted(ByVal arg As Object)
            ' UpdateUserPositionCompletedEvent is the delegate field Visual Basic keeps behind the
            ' UpdateUserPositionCompleted event. It is Nothing while no handler is attached, and
            ' in that case the results, any error and the cancel flag are all discarded without
            ' notice.
            If (Not (Me.UpdateUserPositionCompletedEvent) Is Nothing) Then
                ' InvokeAsync supplies an InvokeCompletedEventArgs here. Calling this handler with
                ' any other object would throw InvalidCastException.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The four parts are forwarded unchanged. Error holds a transport failure or a
                ' server fault, and UserState is the object given to the Async overload, which
                ' lets subscribers match each completion to its call.
                RaiseEvent UpdateUserPositionCompleted(Me, New UpdateUserPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetUserAvailability", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserAvailability(ByVal userID As System.Guid) As Availability
            ' Blocks the calling thread until the server replies. The name string must equal this
            ' method's own name, because Invoke uses it to look up the method's SOAP metadata.
            ' userID fills slot 0 of a one-element array. A server fault surfaces as a
            ' SoapException thrown from this line, so nothing is returned in that case.
            Dim results() As Object = Me.Invoke("GetUserAvailability", New Object() {userID})
            ' With no out parameters, results has only index 0, and it already holds the reply
            ' deserialized to the declared return type. The CType only retypes that value as
            ' Availability.
            Return CType(results(0),Availability)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUserAvailabilityAsync(ByVal userID As System.Guid)
            ' Passes Nothing as userState. This call therefore cannot be singled out later with
            ' CancelAsync, and subscribers cannot tell it apart from other concurrent
            ' GetUserAvailability calls.
            Me.GetUserAvailabilityAsync(userID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUserAvailabilityAsync(ByVal userID As System.Guid, ByVal userState As Object)
            ' The completion delegate is created on the first async call and reused afterwards, so
            ' one SendOrPostCallback instance serves every later call. The check is not
            ' synchronized, but two racing threads would each assign a delegate to the same method
            ' on Me.
            If (Me.GetUserAvailabilityOperationCompleted Is Nothing) Then
                Me.GetUserAvailabilityOperationCompleted = AddressOf Me.OnGetUserAvailabilityOperationCompleted
            End If
            ' Returns at once while the request runs asynchronously. If userState is already
            ' attached to an outstanding call on this proxy, the base class throws
            ' ArgumentException, so concurrent calls need distinct userState objects.
            Me.InvokeAsync("GetUserAvailability", New Object() {userID}, Me.GetUserAvailabilityOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetUserAvailabilityOperationCompleted(ByVal arg As Object)
            ' With no subscriber the reply is dropped. Subscribe to GetUserAvailabilityCompleted
            ' before calling GetUserAvailabilityAsync.
            If (Not (Me.GetUserAvailabilityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw Results array is handed over as it is, not yet cast to Availability.
                RaiseEvent GetUserAvailabilityCompleted(Me, New GetUserAvailabilityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateUserAvailability", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateUserAvailability(ByVal availability As Availability) As Boolean
            ' Sends the whole Availability object as the single wrapped parameter. XmlSerializer
            ' writes only its public fields and properties, so non-public state is not
            ' transmitted.
            Dim results() As Object = Me.Invoke("UpdateUserAvailability", New Object() {availability})
            ' Invoke has already deserialized the reply to Boolean, so CType only unboxes it and
            ' no text-to-Boolean conversion takes place here.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateUserAvailabilityAsync(ByVal availability As Availability)
            ' Delegates to the two-argument overload with no userState; every short Async overload
            ' in this class follows this same path.
            Me.UpdateUserAvailabilityAsync(availability, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateUserAvailabilityAsync(ByVal availability As Availability, ByVal userState As Object)
            ' Same lazy delegate caching as the other Async overloads, kept in its own field per
            ' operation so completions are routed to the right handler.
            If (Me.UpdateUserAvailabilityOperationCompleted Is Nothing) Then
                Me.UpdateUserAvailabilityOperationCompleted = AddressOf Me.OnUpdateUserAvailabilityOperationCompleted
            End If
            ' Builds the argument array exactly as the blocking call does, so both paths send
            ' identical requests.
            Me.InvokeAsync("UpdateUserAvailability", New Object() {availability}, Me.UpdateUserAvailabilityOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateUserAvailabilityOperationCompleted(ByVal arg As Object)
            ' When nothing is subscribed, neither a failed nor a successful update is reported
            ' anywhere.
            If (Not (Me.UpdateUserAvailabilityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Boolean results and errors reach subscribers only through these args; no
                ' exception is thrown to the code that started the call.
                RaiseEvent UpdateUserAvailabilityCompleted(Me, New UpdateUserAvailabilityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/TrimHistoryTables", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TrimHistoryTables(ByVal NumberOfDaysToKeep As Integer, ByVal key As String) As Integer
            ' Arguments are positional: NumberOfDaysToKeep must stay at index 0 and key at index 1
            ' to match this method's parameter order. For example, TrimHistoryTables(30, k) sends
            ' the two-element array {30, k}. Nothing is validated here, so a zero or negative day
            ' count goes to the server as it is.
            Dim results() As Object = Me.Invoke("TrimHistoryTables", New Object() {NumberOfDaysToKeep, key})
            ' If the server faults, Invoke throws before this line runs, so any Integer returned
            ' here comes from a call that completed normally.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TrimHistoryTablesAsync(ByVal NumberOfDaysToKeep As Integer, ByVal key As String)
            ' Same arguments as the blocking call, plus a Nothing userState.
            Me.TrimHistoryTablesAsync(NumberOfDaysToKeep, key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TrimHistoryTablesAsync(ByVal NumberOfDaysToKeep As Integer, ByVal key As String, ByVal userState As Object)
            ' One delegate per proxy instance is enough, because each call's userState, not the
            ' delegate, tells completions apart.
            If (Me.TrimHistoryTablesOperationCompleted Is Nothing) Then
                Me.TrimHistoryTablesOperationCompleted = AddressOf Me.OnTrimHistoryTablesOperationCompleted
            End If
            ' Unlike the blocking call, a server fault does not throw here; it arrives as Error on
            ' TrimHistoryTablesCompleted.
            Me.InvokeAsync("TrimHistoryTables", New Object() {NumberOfDaysToKeep, key}, Me.TrimHistoryTablesOperationCompleted, userState)
        End Sub
        
        Private Sub OnTrimHistoryTablesOperationCompleted(ByVal arg As Object)
            If (Not (Me.TrimHistoryTablesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Subscribers must check Error and Cancelled before reading the count in Results.
                RaiseEvent TrimHistoryTablesCompleted(Me, New TrimHistoryTablesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ReorganizeIndexes", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReorganizeIndexes(ByVal LogDetails As Boolean, ByVal key As String) As String
            ' LogDetails goes at index 0 and key at index 1. Because the array is typed Object,
            ' swapping them still compiles, so an ordering mistake shows up only at run time.
            Dim results() As Object = Me.Invoke("ReorganizeIndexes", New Object() {LogDetails, key})
            ' CType of Nothing to String gives Nothing, so a nil return element reaches the caller
            ' as Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReorganizeIndexesAsync(ByVal LogDetails As Boolean, ByVal key As String)
            ' Forwards both arguments in their original order with a Nothing userState.
            Me.ReorganizeIndexesAsync(LogDetails, key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReorganizeIndexesAsync(ByVal LogDetails As Boolean, ByVal key As String, ByVal userState As Object)
            ' Cached after the first call; later calls skip the AddressOf step.
            If (Me.ReorganizeIndexesOperationCompleted Is Nothing) Then
                Me.ReorganizeIndexesOperationCompleted = AddressOf Me.OnReorganizeIndexesOperationCompleted
            End If
            ' The request is queued and this Sub returns before the server does any work. The
            ' String reply arrives only through ReorganizeIndexesCompleted.
            Me.InvokeAsync("ReorganizeIndexes", New Object() {LogDetails, key}, Me.ReorganizeIndexesOperationCompleted, userState)
        End Sub
        
        Private Sub OnReorganizeIndexesOperationCompleted(ByVal arg As Object)
            ' The backing field is read once per completion, so a handler attached after this
            ' check misses this result.
            If (Not (Me.ReorganizeIndexesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Cancelled is true only when CancelAsync was called with this call's userState
                ' before it finished.
                RaiseEvent ReorganizeIndexesCompleted(Me, New ReorganizeIndexesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/CheckDatabaseIntegrity", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CheckDatabaseIntegrity(ByVal ShowInformationalMessages As Boolean) As String
            ' CheckDatabaseIntegrity(True) sends the one-element array {True}. The String reply is
            ' returned as it is, with no parsing.
            Dim results() As Object = Me.Invoke("CheckDatabaseIntegrity", New Object() {ShowInformationalMessages})
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CheckDatabaseIntegrityAsync(ByVal ShowInformationalMessages As Boolean)
            ' The Boolean flag is forwarded unchanged, with Nothing as userState.
            Me.CheckDatabaseIntegrityAsync(ShowInformationalMessages, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CheckDatabaseIntegrityAsync(ByVal ShowInformationalMessages As Boolean, ByVal userState As Object)
            ' Same one-time delegate registration pattern as the other operations.
            If (Me.CheckDatabaseIntegrityOperationCompleted Is Nothing) Then
                Me.CheckDatabaseIntegrityOperationCompleted = AddressOf Me.OnCheckDatabaseIntegrityOperationCompleted
            End If
            ' Runs asynchronously; errors go to CheckDatabaseIntegrityCompleted instead of being
            ' thrown here.
            Me.InvokeAsync("CheckDatabaseIntegrity", New Object() {ShowInformationalMessages}, Me.CheckDatabaseIntegrityOperationCompleted, userState)
        End Sub
        
        Private Sub OnCheckDatabaseIntegrityOperationCompleted(ByVal arg As Object)
            ' No subscriber means the integrity report text is discarded.
            If (Not (Me.CheckDatabaseIntegrityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CheckDatabaseIntegrityCompleted(Me, New CheckDatabaseIntegrityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ShrinkDatabase", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ShrinkDatabase(ByVal ShowInformationalMessages As Boolean, ByVal key As String) As String
            ' ShrinkDatabase(False, k) sends {False, k}. The call blocks for as long as the server
            ' operation runs, up to the Timeout property inherited from WebClientProtocol, which
            ' is 100,000 milliseconds (100 seconds) unless changed. Past that limit, a
            ' WebException is thrown.
            Dim results() As Object = Me.Invoke("ShrinkDatabase", New Object() {ShowInformationalMessages, key})
            ' Nothing passes through CType unchanged when the server returns no text.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ShrinkDatabaseAsync(ByVal ShowInformationalMessages As Boolean, ByVal key As String)
            ' Forwards both arguments and a Nothing userState to the full overload.
            Me.ShrinkDatabaseAsync(ShowInformationalMessages, key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ShrinkDatabaseAsync(ByVal ShowInformationalMessages As Boolean, ByVal key As String, ByVal userState As Object)
            ' Delegate created once per proxy instance and reused for later ShrinkDatabase calls.
            If (Me.ShrinkDatabaseOperationCompleted Is Nothing) Then
                Me.ShrinkDatabaseOperationCompleted = AddressOf Me.OnShrinkDatabaseOperationCompleted
            End If
            ' The Timeout limit also applies to this asynchronous request; if it is exceeded,
            ' Error on ShrinkDatabaseCompleted carries the WebException.
            Me.InvokeAsync("ShrinkDatabase", New Object() {ShowInformationalMessages, key}, Me.ShrinkDatabaseOperationCompleted, userState)
        End Sub
        
        Private Sub OnShrinkDatabaseOperationCompleted(ByVal arg As Object)
            ' Guard shared by every completion handler: no subscriber, no event args.
            If (Not (Me.ShrinkDatabaseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ShrinkDatabaseCompleted(Me, New ShrinkDatabaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateDatabaseStatistics", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateDatabaseStatistics() As String
            ' New Object(-1) {} declares an array whose upper bound is -1, which means zero
            ' elements, so the request carries an empty wrapper element with no parameters.
            Dim results() As Object = Me.Invoke("UpdateDatabaseStatistics", New Object(-1) {})
            ' Unlike integrity checking and shrinking, this call takes neither a flag nor a key.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateDatabaseStatisticsAsync()
            ' The only argument left to supply is userState, so the short form just passes
            ' Nothing.
            Me.UpdateDatabaseStatisticsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateDatabaseStatisticsAsync(ByVal userState As Object)
            ' Lazy registration, as for the other operations.
            If (Me.UpdateDatabaseStatisticsOperationCompleted Is Nothing) Then
                Me.UpdateDatabaseStatisticsOperationCompleted = AddressOf Me.OnUpdateDatabaseStatisticsOperationCompleted
            End If
            ' Reuses the same empty-array form as the blocking call.
            Me.InvokeAsync("UpdateDatabaseStatistics", New Object(-1) {}, Me.UpdateDatabaseStatisticsOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateDatabaseStatisticsOperationCompleted(ByVal arg As Object)
            ' Skips building event args when nothing listens.
            If (Not (Me.UpdateDatabaseStatisticsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateDatabaseStatisticsCompleted(Me, New UpdateDatabaseStatisticsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateSyncNulls", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateSyncNulls() As Integer
            ' Sends an empty parameter list, as UpdateDatabaseStatistics does.
            Dim results() As Object = Me.Invoke("UpdateSyncNulls", New Object(-1) {})
            ' Integer result, unboxed from the deserialized reply.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateSyncNullsAsync()
            ' Forwards a Nothing userState.
            Me.UpdateSyncNullsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateSyncNullsAsync(ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.UpdateSyncNullsOperationCompleted Is Nothing) Then
                Me.UpdateSyncNullsOperationCompleted = AddressOf Me.OnUpdateSyncNullsOperationCompleted
            End If
            ' Asynchronous counterpart; the Integer reaches subscribers inside the Results array.
            Me.InvokeAsync("UpdateSyncNulls", New Object(-1) {}, Me.UpdateSyncNullsOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateSyncNullsOperationCompleted(ByVal arg As Object)
            ' Without subscribers, the count is discarded.
            If (Not (Me.UpdateSyncNullsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateSyncNullsCompleted(Me, New UpdateSyncNullsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateSyncNullsWithDetails", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateSyncNullsWithDetails(ByVal key As String) As UpdateSyncNullsResult
            ' key is the only argument. This operation returns a structured UpdateSyncNullsResult,
            ' whereas UpdateSyncNulls takes no key and returns only an Integer.
            Dim results() As Object = Me.Invoke("UpdateSyncNullsWithDetails", New Object() {key})
            ' results(0) already holds the deserialized UpdateSyncNullsResult; the CType only
            ' retypes it.
            Return CType(results(0),UpdateSyncNullsResult)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateSyncNullsWithDetailsAsync(ByVal key As String)
            ' Passes key through with no userState.
            Me.UpdateSyncNullsWithDetailsAsync(key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateSyncNullsWithDetailsAsync(ByVal key As String, ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.UpdateSyncNullsWithDetailsOperationCompleted Is Nothing) Then
                Me.UpdateSyncNullsWithDetailsOperationCompleted = AddressOf Me.OnUpdateSyncNullsWithDetailsOperationCompleted
            End If
            ' The same single-element array as the blocking call, sent asynchronously.
            Me.InvokeAsync("UpdateSyncNullsWithDetails", New Object() {key}, Me.UpdateSyncNullsWithDetailsOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateSyncNullsWithDetailsOperationCompleted(ByVal arg As Object)
            ' Completion is reported only to existing subscribers.
            If (Not (Me.UpdateSyncNullsWithDetailsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateSyncNullsWithDetailsCompleted(Me, New UpdateSyncNullsWithDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/CurrentSchema", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CurrentSchema(ByVal clientVersion As Integer) As System.Data.DataSet
            ' clientVersion is sent as the only element. The DataSet is rebuilt on this side from
            ' the schema and data in the reply through its own XML serialization, so the reply
            ' grows with the number of tables and columns.
            Dim results() As Object = Me.Invoke("CurrentSchema", New Object() {clientVersion})
            ' Retypes the deserialized DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CurrentSchemaAsync(ByVal clientVersion As Integer)
            ' Forwards clientVersion with a Nothing userState.
            Me.CurrentSchemaAsync(clientVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CurrentSchemaAsync(ByVal clientVersion As Integer, ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.CurrentSchemaOperationCompleted Is Nothing) Then
                Me.CurrentSchemaOperationCompleted = AddressOf Me.OnCurrentSchemaOperationCompleted
            End If
            ' The DataSet reaches subscribers inside Results, still typed Object.
            Me.InvokeAsync("CurrentSchema", New Object() {clientVersion}, Me.CurrentSchemaOperationCompleted, userState)
        End Sub
        
        Private Sub OnCurrentSchemaOperationCompleted(ByVal arg As Object)
            ' The DataSet is dropped if no handler is attached.
            If (Not (Me.CurrentSchemaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CurrentSchemaCompleted(Me, New CurrentSchemaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/CurrentSchemaXML", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CurrentSchemaXML(ByVal key As String) As String
            ' Same schema area as CurrentSchema, but it takes key instead of clientVersion and
            ' returns a String instead of a DataSet.
            Dim results() As Object = Me.Invoke("CurrentSchemaXML", New Object() {key})
            ' A nil reply becomes Nothing, not an exception.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CurrentSchemaXMLAsync(ByVal key As String)
            ' Passes key through with no userState.
            Me.CurrentSchemaXMLAsync(key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CurrentSchemaXMLAsync(ByVal key As String, ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.CurrentSchemaXMLOperationCompleted Is Nothing) Then
                Me.CurrentSchemaXMLOperationCompleted = AddressOf Me.OnCurrentSchemaXMLOperationCompleted
            End If
            ' Sends the one-element {key} array asynchronously.
            Me.InvokeAsync("CurrentSchemaXML", New Object() {key}, Me.CurrentSchemaXMLOperationCompleted, userState)
        End Sub
        
        Private Sub OnCurrentSchemaXMLOperationCompleted(ByVal arg As Object)
            ' Same subscriber guard as the other handlers.
            If (Not (Me.CurrentSchemaXMLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CurrentSchemaXMLCompleted(Me, New CurrentSchemaXMLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateTableData", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateTableData(ByVal clientData As System.Data.DataSet, ByVal forceUpdate As Boolean) As System.Data.DataSet
            ' The whole clientData DataSet, schema included, is serialized into the request, with
            ' forceUpdate at index 1. The DataSet returned is a new object deserialized from the
            ' reply, separate from clientData, so callers must use the returned instance.
            Dim results() As Object = Me.Invoke("UpdateTableData", New Object() {clientData, forceUpdate})
            ' Retypes the reply as a DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateTableDataAsync(ByVal clientData As System.Data.DataSet, ByVal forceUpdate As Boolean)
            ' Forwards both arguments in order with a Nothing userState.
            Me.UpdateTableDataAsync(clientData, forceUpdate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateTableDataAsync(ByVal clientData As System.Data.DataSet, ByVal forceUpdate As Boolean, ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.UpdateTableDataOperationCompleted Is Nothing) Then
                Me.UpdateTableDataOperationCompleted = AddressOf Me.OnUpdateTableDataOperationCompleted
            End If
            ' Serialization of clientData starts when the request is sent, so changing the DataSet
            ' before completion can change what is sent.
            Me.InvokeAsync("UpdateTableData", New Object() {clientData, forceUpdate}, Me.UpdateTableDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateTableDataOperationCompleted(ByVal arg As Object)
            ' Same subscriber guard as the other handlers.
            If (Not (Me.UpdateTableDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateTableDataCompleted(Me, New UpdateTableDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateTableDataCompressed", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateTableDataCompressed(<System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal clientData() As Byte, ByVal forceUpdate As Boolean) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Both the byte-array parameter and the return value are marked base64Binary, so the
            ' bytes travel as base64 text and grow by a third: 3,000 bytes become 4,000
            ' characters. Nothing here compresses or expands the bytes; they are sent and returned
            ' exactly as given.
            Dim results() As Object = Me.Invoke("UpdateTableDataCompressed", New Object() {clientData, forceUpdate})
            ' The base64 reply has already been decoded into a Byte array, so the CType only
            ' retypes it.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateTableDataCompressedAsync(ByVal clientData() As Byte, ByVal forceUpdate As Boolean)
            ' Forwards the array and flag with a Nothing userState.
            Me.UpdateTableDataCompressedAsync(clientData, forceUpdate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateTableDataCompressedAsync(ByVal clientData() As Byte, ByVal forceUpdate As Boolean, ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.UpdateTableDataCompressedOperationCompleted Is Nothing) Then
                Me.UpdateTableDataCompressedOperationCompleted = AddressOf Me.OnUpdateTableDataCompressedOperationCompleted
            End If
            ' The byte array is encoded when the request is written; changing its contents before
            ' then can change what is sent.
            Me.InvokeAsync("UpdateTableDataCompressed", New Object() {clientData, forceUpdate}, Me.UpdateTableDataCompressedOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateTableDataCompressedOperationCompleted(ByVal arg As Object)
            ' Same subscriber guard as the other handlers.
            If (Not (Me.UpdateTableDataCompressedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateTableDataCompressedCompleted(Me, New UpdateTableDataCompressedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ArchiveOneToOneRelationshipV"& _ 
            "iolations", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ArchiveOneToOneRelationshipViolations(ByVal key As String) As Integer
            ' The SOAP action in the attribute above is split across two source lines with & _ and
            ' must still join into the full action string. The name passed here is the unsplit
            ' method name that Invoke looks up.
            Dim results() As Object = Me.Invoke("ArchiveOneToOneRelationshipViolations", New Object() {key})
            ' The Integer count is unboxed from results(0).
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ArchiveOneToOneRelationshipViolationsAsync(ByVal key As String)
            ' Passes key with no userState.
            Me.ArchiveOneToOneRelationshipViolationsAsync(key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ArchiveOneToOneRelationshipViolationsAsync(ByVal key As String, ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.ArchiveOneToOneRelationshipViolationsOperationCompleted Is Nothing) Then
                Me.ArchiveOneToOneRelationshipViolationsOperationCompleted = AddressOf Me.OnArchiveOneToOneRelationshipViolationsOperationCompleted
            End If
            ' Same {key} array as the blocking call.
            Me.InvokeAsync("ArchiveOneToOneRelationshipViolations", New Object() {key}, Me.ArchiveOneToOneRelationshipViolationsOperationCompleted, userState)
        End Sub
        
        Private Sub OnArchiveOneToOneRelationshipViolationsOperationCompleted(ByVal arg As Object)
            ' Same subscriber guard as the other handlers.
            If (Not (Me.ArchiveOneToOneRelationshipViolationsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ArchiveOneToOneRelationshipViolationsCompleted(Me, New ArchiveOneToOneRelationshipViolationsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTableDataCompressed", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTableDataCompressed(ByVal tableName As String, ByVal syncVersion As Long, ByVal maxRecords As Integer, ByVal clientVersion As Integer) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Sends four positional arguments: tableName, syncVersion as a Long (so it may exceed
            ' the Integer maximum of 2,147,483,647), maxRecords and clientVersion. For example, a
            ' call with ("Orders", 0, 500, 2) sends {"Orders", 0L, 500, 2}.
            Dim results() As Object = Me.Invoke("GetTableDataCompressed", New Object() {tableName, syncVersion, maxRecords, clientVersion})
            ' The base64 reply has already been decoded into bytes; interpreting them is left to
            ' the caller.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTableDataCompressedAsync(ByVal tableName As String, ByVal syncVersion As Long, ByVal maxRecords As Integer, ByVal clientVersion As Integer)
            ' Forwards all four arguments in order with a Nothing userState.
            Me.GetTableDataCompressedAsync(tableName, syncVersion, maxRecords, clientVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTableDataCompressedAsync(ByVal tableName As String, ByVal syncVersion As Long, ByVal maxRecords As Integer, ByVal clientVersion As Integer, ByVal userState As Object)
            ' Delegate cached on first use.
            If (Me.GetTableDataCompressedOperationCompleted Is Nothing) Then
                Me.GetTableDataCompressedOperationCompleted = AddressOf Me.OnGetTableDataCompressedOperationCompleted
            End If
            ' The four-element array matches the blocking call's order exactly; reordering either
            ' one alone would send mismatched requests.
            Me.InvokeAsync("GetTableDataCompressed", New Object() {tableName, syncVersion, maxRecords, clientVersion}, Me.GetTableDataCompressedOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTableDataCompressedOperationCompleted(ByVal arg As Object)
            ' Same subscriber guard as the other handlers.
            If (Not (Me.GetTableDataCompressedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The decoded byte array reaches subscribers as element 0 of Results.
                RaiseEvent GetTableDataCompressedCompleted(Me, New GetTableDataCompressedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
