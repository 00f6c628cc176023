' Exposes remote SOAP operations as ordinary methods on a client proxy built on
' SoapHttpClientProtocol. Each operation follows the same shape. A synchronous method packs its
' arguments into an object array, passes it to the inherited Invoke, and casts element 0 of the
' reply. A pair of Async overloads sends the same array through InvokeAsync, and a private handler
' turns the library's InvokeCompletedEventArgs into a typed completion event. The only state the
' members share is one lazily created callback delegate per operation and each event's subscriber
' list, so a caller must subscribe before starting an async call or its outcome is discarded.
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
        ''' Convenience overload that passes Nothing as the user state, so the completion event
        ''' cannot tell this call apart from another started the same way; the library rejects a
        ''' second concurrent call whose state matches a pending one, so overlapping calls need the
        ''' userState overload with distinct objects.
        ''' </summary>
        Public Overloads Sub ReceiveStatusUpdateAsync(ByVal fromCompanyID As String, ByVal fromAuthorization() As Byte, ByVal fromDataSet As DataSet)
            ' Delegating here keeps the delegate setup and the argument order in one place, the
            ' four-argument overload below.
            Me.ReceiveStatusUpdateAsync(fromCompanyID, fromAuthorization, fromDataSet, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts the ReceiveStatusUpdate operation and returns at once without waiting for the
        ''' reply; the outcome arrives later through ReceiveStatusUpdateCompleted, which hands
        ''' userState back so a caller with several calls in flight can match each reply to its
        ''' request.
        ''' </summary>
        Public Overloads Sub ReceiveStatusUpdateAsync(ByVal fromCompanyID As String, ByVal fromAuthorization() As Byte, ByVal fromDataSet As DataSet, ByVal userState As Object)
            ' The callback delegate is built on first use and then reused by every later call on
            ' this proxy, so repeated calls do not allocate a new delegate each time.
            If (Me.ReceiveStatusUpdateOperationCompleted Is Nothing) Then
                Me.ReceiveStatusUpdateOperationCompleted = AddressOf Me.OnReceiveStatusUpdateOperationCompleted
            End If
            ' The array order must match the parameter order the service expects: company ID, then
            ' the authorization bytes, then the DataSet. InvokeAsync finds the operation's SOAP
            ' metadata by this name string, so the string and the method carrying the
            ' SoapDocumentMethodAttribute must be renamed together.
            Me.InvokeAsync("ReceiveStatusUpdate", New Object() {fromCompanyID, fromAuthorization, fromDataSet}, Me.ReceiveStatusUpdateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called by the library when the asynchronous call finishes, with arg holding the
        ''' InvokeCompletedEventArgs it built; the library posts this through the synchronization
        ''' context captured when the call started, so in a UI application the event fires on the
        ''' starting thread.
        ''' </summary>
        Private Sub OnReceiveStatusUpdateOperationCompleted(ByVal arg As Object)
            ' ReceiveStatusUpdateCompletedEvent is the backing delegate VB generates for the
            ' ReceiveStatusUpdateCompleted event; when nobody has subscribed, the reply is dropped
            ' silently, and so is any error it carries.
            If (Not (Me.ReceiveStatusUpdateCompletedEvent) Is Nothing) Then
                ' The cast relies on the library always handing its own InvokeCompletedEventArgs
                ' to the callback passed to InvokeAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the decoded reply array and Error holds any exception from the
                ' transport or a SOAP fault. Cancelled becomes True after CancelAsync is called
                ' with the same user state, and UserState is the object given when the call was
                ' started.
                RaiseEvent ReceiveStatusUpdateCompleted(Me, New ReceiveStatusUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document/literal with wrapped parameters: the request body is one element named after
        ''' the operation in the request namespace, with one child element per parameter in
        ''' declaration order, and the first string is sent as the SOAPAction header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ErrorLogEntry", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ErrorLogEntry(ByVal Name As String, ByVal ErrorType As String, ByVal ErrorMessage As String, ByVal ErrorStack As String, ByVal VersionNo As String)
            ' Blocks until the reply arrives. The operation returns nothing, so the result array
            ' from Invoke is discarded. A server fault surfaces as a SoapException and a transport
            ' failure as a WebException, both thrown straight to the caller.
            Me.Invoke("ErrorLogEntry", New Object() {Name, ErrorType, ErrorMessage, ErrorStack, VersionNo})
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as the user state; see the ReceiveStatusUpdate overload for what that
        ''' means for overlapping calls.
        ''' </summary>
        Public Overloads Sub ErrorLogEntryAsync(ByVal Name As String, ByVal ErrorType As String, ByVal ErrorMessage As String, ByVal ErrorStack As String, ByVal VersionNo As String)
            Me.ErrorLogEntryAsync(Name, ErrorType, ErrorMessage, ErrorStack, VersionNo, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same asynchronous pattern as ReceiveStatusUpdateAsync. The five strings must keep the
        ''' order ErrorLogEntry declares (name, type, message, stack, version number), because the
        ''' library matches them to parameters by position, not by name.
        ''' </summary>
        Public Overloads Sub ErrorLogEntryAsync(ByVal Name As String, ByVal ErrorType As String, ByVal ErrorMessage As String, ByVal ErrorStack As String, ByVal VersionNo As String, ByVal userState As Object)
            ' Lazy one-time creation of this operation's callback, as for every operation in the
            ' class.
            If (Me.ErrorLogEntryOperationCompleted Is Nothing) Then
                Me.ErrorLogEntryOperationCompleted = AddressOf Me.OnErrorLogEntryOperationCompleted
            End If
            ' The operation name here must equal the one in ErrorLogEntry's Invoke call, since
            ' both resolve to the same SOAP metadata.
            Me.InvokeAsync("ErrorLogEntry", New Object() {Name, ErrorType, ErrorMessage, ErrorStack, VersionNo}, Me.ErrorLogEntryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for ErrorLogEntryAsync; it raises ErrorLogEntryCompleted only when a
        ''' handler is attached.
        ''' </summary>
        Private Sub OnErrorLogEntryOperationCompleted(ByVal arg As Object)
            If (Not (Me.ErrorLogEntryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The operation has no return value, so completion uses the plain
                ' AsyncCompletedEventArgs, which carries only the error, the cancellation flag and
                ' the user state, and Results is not passed on.
                RaiseEvent ErrorLogEntryCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same document/literal wrapped binding as the other operations, with its own SOAPAction
        ''' string.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateDatabaseSchema", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateDatabaseSchema(ByVal recreateIndexes As Boolean, ByVal key As String) As String
            ' The Boolean flag and the key travel in parameter order. The reply is decoded into an
            ' object array whose element 0 is the operation's single return value.
            Dim results() As Object = Me.Invoke("UpdateDatabaseSchema", New Object() {recreateIndexes, key})
            ' With Option Strict Off, CType from Object compiles to a runtime conversion, so a
            ' null reply element comes back as Nothing rather than raising an error.
            Return CType(results(0),String)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as the user state through to the three-argument overload.
        ''' </summary>
        Public Overloads Sub UpdateDatabaseSchemaAsync(ByVal recreateIndexes As Boolean, ByVal key As String)
            Me.UpdateDatabaseSchemaAsync(recreateIndexes, key, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts UpdateDatabaseSchema without blocking; the returned string is delivered later
        ''' through UpdateDatabaseSchemaCompleted.
        ''' </summary>
        Public Overloads Sub UpdateDatabaseSchemaAsync(ByVal recreateIndexes As Boolean, ByVal key As String, ByVal userState As Object)
            If (Me.UpdateDatabaseSchemaOperationCompleted Is Nothing) Then
                Me.UpdateDatabaseSchemaOperationCompleted = AddressOf Me.OnUpdateDatabaseSchemaOperationCompleted
            End If
            ' The argument array must stay identical in order to the one built by the synchronous
            ' UpdateDatabaseSchema.
            Me.InvokeAsync("UpdateDatabaseSchema", New Object() {recreateIndexes, key}, Me.UpdateDatabaseSchemaOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler that forwards the whole Results array so the typed args can expose
        ''' the returned string.
        ''' </summary>
        Private Sub OnUpdateDatabaseSchemaOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateDatabaseSchemaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' UpdateDatabaseSchemaCompletedEventArgs receives the raw Results array together
                ' with the error, cancellation and user-state values.
                RaiseEvent UpdateDatabaseSchemaCompleted(Me, New UpdateDatabaseSchemaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Binding for GetAdjustment, which takes an Integer customer ID and returns a Decimal.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetAdjustment", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAdjustment(ByVal CustomerID As Integer) As Decimal
            ' Example: GetAdjustment(42) sends the array {42}, and a reply of 12.50 comes back in
            ' results(0) as a boxed Decimal.
            Dim results() As Object = Me.Invoke("GetAdjustment", New Object() {CustomerID})
            ' CType unboxes the Decimal. Because Option Strict is off, this is a runtime
            ' conversion, and a Nothing element converts to 0 instead of throwing.
            Return CType(results(0),Decimal)
        End Function
        
        Public Overloads Sub GetAdjustmentAsync(ByVal CustomerID As Integer)
            Me.GetAdjustmentAsync(CustomerID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetAdjustment without blocking; the Decimal is read from
        ''' GetAdjustmentCompletedEventArgs once the call finishes.
        ''' </summary>
        Public Overloads Sub GetAdjustmentAsync(ByVal CustomerID As Integer, ByVal userState As Object)
            If (Me.GetAdjustmentOperationCompleted Is Nothing) Then
                Me.GetAdjustmentOperationCompleted = AddressOf Me.OnGetAdjustmentOperationCompleted
            End If
            Me.InvokeAsync("GetAdjustment", New Object() {CustomerID}, Me.GetAdjustmentOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetAdjustmentOperationCompleted(ByVal arg As Object)
            ' If no subscriber is attached, the adjustment value and any error are lost.
            If (Not (Me.GetAdjustmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetAdjustmentCompleted(Me, New GetAdjustmentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetNameFromEmail", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetNameFromEmail(ByVal EmailAddress As String) As String
            ' Sends the email address as the single wrapped parameter and waits for the string
            ' reply.
            Dim results() As Object = Me.Invoke("GetNameFromEmail", New Object() {EmailAddress})
            ' A null name in the reply becomes Nothing, so callers should check for it before
            ' using the string.
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetNameFromEmailAsync(ByVal EmailAddress As String)
            Me.GetNameFromEmailAsync(EmailAddress, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of GetNameFromEmail; each distinct userState can be in flight at the
        ''' same time.
        ''' </summary>
        Public Overloads Sub GetNameFromEmailAsync(ByVal EmailAddress As String, ByVal userState As Object)
            If (Me.GetNameFromEmailOperationCompleted Is Nothing) Then
                Me.GetNameFromEmailOperationCompleted = AddressOf Me.OnGetNameFromEmailOperationCompleted
            End If
            Me.InvokeAsync("GetNameFromEmail", New Object() {EmailAddress}, Me.GetNameFromEmailOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetNameFromEmailOperationCompleted(ByVal arg As Object)
            ' The handler does nothing unless GetNameFromEmailCompleted has at least one
            ' subscriber.
            If (Not (Me.GetNameFromEmailCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetNameFromEmailCompleted(Me, New GetNameFromEmailCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetCustomer", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCustomer(ByVal ID As Integer) As DataSet
            ' The DataSet in results(0) is deserialized from the reply XML into a new local
            ' object, so edits to it do not reach the service by themselves.
            Dim results() As Object = Me.Invoke("GetCustomer", New Object() {ID})
            Return CType(results(0),DataSet)
        End Function
        
        Public Overloads Sub GetCustomerAsync(ByVal ID As Integer)
            Me.GetCustomerAsync(ID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts GetCustomer without blocking; the DataSet arrives in
        ''' GetCustomerCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub GetCustomerAsync(ByVal ID As Integer, ByVal userState As Object)
            If (Me.GetCustomerOperationCompleted Is Nothing) Then
                Me.GetCustomerOperationCompleted = AddressOf Me.OnGetCustomerOperationCompleted
            End If
            Me.InvokeAsync("GetCustomer", New Object() {ID}, Me.GetCustomerOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCustomerOperationCompleted(ByVal arg As Object)
            ' A null check on the backing delegate guards the RaiseEvent, so no work is done for
            ' unobserved completions.
            If (Not (Me.GetCustomerCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCustomerCompleted(Me, New GetCustomerCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetBillingSchedule", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetBillingSchedule(ByVal CustomerID As System.Guid) As DataSet
            ' The Guid is written into the request as its standard hyphenated text form by the XML
            ' serializer.
            Dim results() As Object = Me.Invoke("GetBillingSchedule", New Object() {CustomerID})
            ' The cast is to DataSet, so a reply of another type fails here with an
            ' InvalidCastException.
            Return CType(results(0),DataSet)
        End Function
        
        Public Overloads Sub GetBillingScheduleAsync(ByVal CustomerID As System.Guid)
            Me.GetBillingScheduleAsync(CustomerID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of GetBillingSchedule with the same Guid argument.
        ''' </summary>
        Public Overloads Sub GetBillingScheduleAsync(ByVal CustomerID As System.Guid, ByVal userState As Object)
            If (Me.GetBillingScheduleOperationCompleted Is Nothing) Then
                Me.GetBillingScheduleOperationCompleted = AddressOf Me.OnGetBillingScheduleOperationCompleted
            End If
            Me.InvokeAsync("GetBillingSchedule", New Object() {CustomerID}, Me.GetBillingScheduleOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetBillingScheduleOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetBillingScheduleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetBillingScheduleCompleted(Me, New GetBillingScheduleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/CustomerExists", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CustomerExists(ByVal Name As String) As Boolean
            ' Sends the name and reads a Boolean; with Option Strict Off, a Nothing result
            ' converts to False, so an empty reply reads the same as a negative answer.
            Dim results() As Object = Me.Invoke("CustomerExists", New Object() {Name})
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub CustomerExistsAsync(ByVal Name As String)
            Me.CustomerExistsAsync(Name, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of CustomerExists; the Boolean is read from
        ''' CustomerExistsCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub CustomerExistsAsync(ByVal Name As String, ByVal userState As Object)
            If (Me.CustomerExistsOperationCompleted Is Nothing) Then
                Me.CustomerExistsOperationCompleted = AddressOf Me.OnCustomerExistsOperationCompleted
            End If
            Me.InvokeAsync("CustomerExists", New Object() {Name}, Me.CustomerExistsOperationCompleted, userState)
        End Sub
        
        Private Sub OnCustomerExistsOperationCompleted(ByVal arg As Object)
            If (Not (Me.CustomerExistsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent CustomerExistsCompleted(Me, New CustomerExistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/EmailExists", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function EmailExists(ByVal EmailAddress As String, ByVal CustomerID As System.Guid) As Boolean
            ' Two parameters travel in order, email address first and Guid second; swapping them
            ' in the array would send each value under the wrong element.
            Dim results() As Object = Me.Invoke("EmailExists", New Object() {EmailAddress, CustomerID})
            ' Same Boolean conversion as CustomerExists: a Nothing element yields False.
            Return CType(results(0),Boolean)
        End Function
        
        Public Overloads Sub EmailExistsAsync(ByVal EmailAddress As String, ByVal CustomerID As System.Guid)
            Me.EmailExistsAsync(EmailAddress, CustomerID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of EmailExists with the same two-element array in the same order.
        ''' </summary>
        Public Overloads Sub EmailExistsAsync(ByVal EmailAddress As String, ByVal CustomerID As System.Guid, ByVal userState As Object)
            If (Me.EmailExistsOperationCompleted Is Nothing) Then
                Me.EmailExistsOperationCompleted = AddressOf Me.OnEmailExistsOperationCompleted
            End If
            Me.InvokeAsync("EmailExists", New Object() {EmailAddress, CustomerID}, Me.EmailExistsOperationCompleted, userState)
        End Sub
        
        Private Sub OnEmailExistsOperationCompleted(ByVal arg As Object)
            If (Not (Me.EmailExistsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent EmailExistsCompleted(Me, New EmailExistsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetCustomerName", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCustomerName(ByVal ID As System.Guid) As String
            ' Takes a Guid ID, while GetCompanyName takes a String ID, so the two keys are not
            ' interchangeable even though both calls return a name string.
            Dim results() As Object = Me.Invoke("GetCustomerName", New Object() {ID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCustomerNameAsync(ByVal ID As System.Guid)
            Me.GetCustomerNameAsync(ID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of GetCustomerName; the result string is delivered through
        ''' GetCustomerNameCompletedEventArgs.
        ''' </summary>
        Public Overloads Sub GetCustomerNameAsync(ByVal ID As System.Guid, ByVal userState As Object)
            If (Me.GetCustomerNameOperationCompleted Is Nothing) Then
                Me.GetCustomerNameOperationCompleted = AddressOf Me.OnGetCustomerNameOperationCompleted
            End If
            Me.InvokeAsync("GetCustomerName", New Object() {ID}, Me.GetCustomerNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCustomerNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCustomerNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCustomerNameCompleted(Me, New GetCustomerNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetCompanyName", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCompanyName(ByVal ID As String) As String
            ' Sends the String ID as given, including Nothing, and returns the reply string
            ' unchanged.
            Dim results() As Object = Me.Invoke("GetCompanyName", New Object() {ID})
            Return CType(results(0),String)
        End Function
        
        Public Overloads Sub GetCompanyNameAsync(ByVal ID As String)
            Me.GetCompanyNameAsync(ID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of GetCompanyName with the same single String argument.
        ''' </summary>
        Public Overloads Sub GetCompanyNameAsync(ByVal ID As String, ByVal userState As Object)
            If (Me.GetCompanyNameOperationCompleted Is Nothing) Then
                Me.GetCompanyNameOperationCompleted = AddressOf Me.OnGetCompanyNameOperationCompleted
            End If
            Me.InvokeAsync("GetCompanyName", New Object() {ID}, Me.GetCompanyNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetCompanyNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCompanyNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCompanyNameCompleted(Me, New GetCompanyNameCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/LoadCustomers", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadCustomers() As DataSet
            ' New Object(-1) {} declares an array whose upper bound is -1, that is, an array with
            ' no elements, which is how an operation without parameters is invoked.
            Dim results() As Object = Me.Invoke("LoadCustomers", New Object(-1) {})
            Return CType(results(0),DataSet)
        End Function
        
        Public Overloads Sub LoadCustomersAsync()
            Me.LoadCustomersAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts LoadCustomers without blocking; the same empty argument array is used as in the
        ''' synchronous call.
        ''' </summary>
        Public Overloads Sub LoadCustomersAsync(ByVal userState As Object)
            If (Me.LoadCustomersOperationCompleted Is Nothing) Then
                Me.LoadCustomersOperationCompleted = AddressOf Me.OnLoadCustomersOperationCompleted
            End If
            Me.InvokeAsync("LoadCustomers", New Object(-1) {}, Me.LoadCustomersOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadCustomersOperationCompleted(ByVal arg As Object)
            ' Completion handler that forwards the DataSet reply through
            ' LoadCustomersCompletedEventArgs when subscribed.
            If (Not (Me.LoadCustomersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadCustomersCompleted(Me, New LoadCustomersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/LoadCustomerSchema", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadCustomerSchema() As DataSet
            ' Takes no parameters, like LoadCustomers, and returns the reply as a DataSet.
            Dim results() As Object = Me.Invoke("LoadCustomerSchema", New Object(-1) {})
            Return CType(results(0),DataSet)
        End Function
        
        Public Overloads Sub LoadCustomerSchemaAsync()
            Me.LoadCustomerSchemaAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of LoadCustomerSchema, using the same empty argument array.
        ''' </summary>
        Public Overloads Sub LoadCustomerSchemaAsync(ByVal userState As Object)
            If (Me.LoadCustomerSchemaOperationCompleted Is Nothing) Then
                Me.LoadCustomerSchemaOperationCompleted = AddressOf Me.OnLoadCustomerSchemaOperationCompleted
            End If
            Me.InvokeAsync("LoadCustomerSchema", New Object(-1) {}, Me.LoadCustomerSchemaOperationCompleted, userState)
        End Sub
        
        Private Sub OnLoadCustomerSchemaOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadCustomerSchemaCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadCustomerSchemaCompleted(Me, New LoadCustomerSchemaCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateCustomers", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateCustomers(ByVal CustomerData As DataSet, ByVal ForceUpdate As Boolean)
            ' Sends the whole DataSet and the Boolean flag in parameter order and blocks until the
            ' service replies; any result array is ignored.
            Me.Invoke("UpdateCustomers", New Object() {CustomerData, ForceUpdate})
        End Sub
        
        Public Overloads Sub UpdateCustomersAsync(ByVal CustomerData As DataSet, ByVal ForceUpdate As Boolean)
            Me.UpdateCustomersAsync(CustomerData, ForceUpdate, Nothing)
        End Sub
        
        ''' <summary>
        ''' Starts UpdateCustomers without blocking. The DataSet is serialized when the request is
        ''' written, so changing it before completion can race with that serialization.
        ''' </summary>
        Public Overloads Sub UpdateCustomersAsync(ByVal CustomerData As DataSet, ByVal ForceUpdate As Boolean, ByVal userState As Object)
            If (Me.UpdateCustomersOperationCompleted Is Nothing) Then
                Me.UpdateCustomersOperationCompleted = AddressOf Me.OnUpdateCustomersOperationCompleted
            End If
            Me.InvokeAsync("UpdateCustomers", New Object() {CustomerData, ForceUpdate}, Me.UpdateCustomersOperationCompleted, userState)
        End Sub
        
        Private Sub OnUpdateCustomersOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateCustomersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No return value, so subscribers get a plain AsyncCompletedEventArgs and should
                ' check its Error property to learn whether the update failed.
                RaiseEvent UpdateCustomersCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/DeleteCompanyName", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub DeleteCompanyName(ByVal CompanyNameID As Integer)
            ' Sends the Integer ID and waits; success is shown only by the absence of an
            ' exception.
            Me.Invoke("DeleteCompanyName", New Object() {CompanyNameID})
        End Sub
        
        Public Overloads Sub DeleteCompanyNameAsync(ByVal CompanyNameID As Integer)
            Me.DeleteCompanyNameAsync(CompanyNameID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of DeleteCompanyName; the outcome is reported through
        ''' DeleteCompanyNameCompleted.
        ''' </summary>
        Public Overloads Sub DeleteCompanyNameAsync(ByVal CompanyNameID As Integer, ByVal userState As Object)
            If (Me.DeleteCompanyNameOperationCompleted Is Nothing) Then
                Me.DeleteCompanyNameOperationCompleted = AddressOf Me.OnDeleteCompanyNameOperationCompleted
            End If
            Me.InvokeAsync("DeleteCompanyName", New Object() {CompanyNameID}, Me.DeleteCompanyNameOperationCompleted, userState)
        End Sub
        
        Private Sub OnDeleteCompanyNameOperationCompleted(ByVal arg As Object)
            If (Not (Me.DeleteCompanyNameCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' A failed delete shows up only in the Error property here, because nothing is
                ' thrown on the async path.
                RaiseEvent DeleteCompanyNameCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/MarkOrderAsBilled", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub MarkOrderAsBilled(ByVal TrackingID As System.Guid)
            ' Sends the tracking Guid and waits; the operation returns nothing, so the call either
            ' completes or throws.
            Me.Invoke("MarkOrderAsBilled", New Object() {TrackingID})
        End Sub
        
        Public Overloads Sub MarkOrderAsBilledAsync(ByVal TrackingID As System.Guid)
            Me.MarkOrderAsBilledAsync(TrackingID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Asynchronous form of MarkOrderAsBilled with the same single Guid argument.
        ''' </summary>
        Public Overloads Sub MarkOrderAsBilledAsync(ByVal TrackingID As System.Guid, ByVal userState As Object)
            If (Me.MarkOrderAsBilledOperationCompleted Is Nothing) Then
                Me.MarkOrderAsBilledOperationCompleted = AddressOf Me.OnMarkOrderAsBilledOperationCompleted
            End If
            Me.InvokeAsync("MarkOrderAsBilled", New Object() {TrackingID}, Me.MarkOrderAsBilledOperationCompleted, userState)
        End Sub
        
        Private Sub OnMarkOrderAsBilledOperationCompleted(ByVal arg As Object)
            If (Not (Me.MarkOrderAsBilledCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses the plain AsyncCompletedEventArgs because the operation returns no value.
                RaiseEvent MarkOrderAsBilledCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/MarkCycleAsRan", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub MarkCycleAsRan(ByVal BillingScheduleID As String, ByVal lastCycleDate As Date)
            ' The Date goes out as an XML dateTime. The XML serializer writes a local offset for a
            ' Local kind, a trailing Z for a Utc kind and no offset for Unspecified, so the Kind
            ' of lastCycleDate affects what the service receives.
            Me.Invoke("MarkCycleAsRan", New Object() {BillingScheduleID, lastCycleDate})
        End Sub
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as the user state to the three-argument
        ''' MarkCycleAsRanAsync.
        ''' </summary>
        Public Overloads Sub MarkCycleAsRanAsync(ByVal BillingScheduleID As String, ByVal lastCycleDate As Date)
            ' Forwards both arguments unchanged, keeping the schedule ID and date in the order the
            ' service expects.
            Me.MarkCycleAsRanAsync(BillingScheduleID, lastCycleDate, Nothing)
        End Sub
        
    End Class
    
End Namespace
