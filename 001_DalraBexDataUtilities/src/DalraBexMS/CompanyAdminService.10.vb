' Lets client code call the company administration web service as ordinary methods. Most
' operations come in two forms. A blocking method passes its arguments to the base class Invoke
' and casts the first item of the reply. Asynchronous overloads start the same SOAP operation
' through InvokeAsync: the overload without a state argument forwards Nothing to the full
' overload, which creates a completion callback once, caches it in a field and reuses it. When the
' call finishes, the base class runs that callback, which copies the InvokeCompletedEventArgs into
' the operation's own event args and raises the matching Completed event. The operations cover
' geocoding failure logging, diagnostics upload, partnership maintenance, the pending partner
' update queue, and record and status exchange between companies.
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
        Public Overloads Sub AddressLoggedAsGeocodingFailureAsync(ByVal address As String, ByVal userState As Object)
            ' The completion delegate is created on first use and kept in the field, so later
            ' calls reuse one delegate instead of building a new one each time.
            If (Me.AddressLoggedAsGeocodingFailureOperationCompleted Is Nothing) Then
                ' AddressOf binds the handler to this proxy instance, so the Completed event
                ' reports this object as its sender.
                Me.AddressLoggedAsGeocodingFailureOperationCompleted = AddressOf Me.OnAddressLoggedAsGeocodingFailureOperationCompleted
            End If
            ' The name string must match a proxy method that carries the SOAP method attribute,
            ' because the base class looks up serialization details by that name. The base class
            ' rejects a second pending call with the same userState, so overlapping calls need
            ' distinct state objects.
            Me.InvokeAsync("AddressLoggedAsGeocodingFailure", New Object() {address}, Me.AddressLoggedAsGeocodingFailureOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when the asynchronous call ends, whether it succeeded, faulted or was cancelled.
        ''' The base class passes its result object typed as Object.
        ''' </summary>
        Private Sub OnAddressLoggedAsGeocodingFailureOperationCompleted(ByVal arg As Object)
            ' Reads the event's backing field. With no subscriber, the outcome of the call,
            ' including any error, is discarded without notice.
            If (Not (Me.AddressLoggedAsGeocodingFailureCompletedEvent) Is Nothing) Then
                ' The base class hands this callback an InvokeCompletedEventArgs, so the cast
                ' matches what InvokeAsync supplies.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results are passed on so the event args can expose the reply value. Error and
                ' Cancelled are copied so handlers can tell a fault or cancellation from a normal
                ' reply before they read the result.
                RaiseEvent AddressLoggedAsGeocodingFailureCompleted(Me, New AddressLoggedAsGeocodingFailureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/AddGeocodingFailure", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddGeocodingFailure(ByVal address As String, ByVal geocodingService As Integer)
            ' Blocks until the service replies. The operation returns no value, so the array
            ' returned by Invoke is ignored. A SOAP fault or transport failure surfaces as an
            ' exception thrown from Invoke.
            Me.Invoke("AddGeocodingFailure", New Object() {address, geocodingService})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddGeocodingFailureAsync(ByVal address As String, ByVal geocodingService As Integer)
            ' Forwarding Nothing as userState means two overlapping calls through this overload
            ' collide, because the base class refuses a second pending call that has the same
            ' state.
            Me.AddGeocodingFailureAsync(address, geocodingService, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub AddGeocodingFailureAsync(ByVal address As String, ByVal geocodingService As Integer, ByVal userState As Object)
            ' The callback field starts empty and is filled only here, so the first async call of
            ' this operation pays the cost of creating the delegate.
            If (Me.AddGeocodingFailureOperationCompleted Is Nothing) Then
                Me.AddGeocodingFailureOperationCompleted = AddressOf Me.OnAddGeocodingFailureOperationCompleted
            End If
            ' The array is mapped onto the SOAP elements by position, so it must follow the
            ' synchronous method's parameter order: address, then geocodingService.
            Me.InvokeAsync("AddGeocodingFailure", New Object() {address, geocodingService}, Me.AddGeocodingFailureOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the call that returns no value. It is only reached through the
        ''' delegate cached above.
        ''' </summary>
        Private Sub OnAddGeocodingFailureOperationCompleted(ByVal arg As Object)
            ' If nobody subscribed, a failed call here goes unreported, because the handler throws
            ' nothing and logs nothing.
            If (Not (Me.AddGeocodingFailureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Uses plain AsyncCompletedEventArgs because the operation returns nothing.
                ' Handlers get only the error, the cancellation flag and userState.
                RaiseEvent AddGeocodingFailureCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SubmitClientDiagnostics", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SubmitClientDiagnostics(ByVal userID As System.Guid, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal diagnosticsPackage() As Byte)
            ' The attribute on diagnosticsPackage sends the bytes as base64 text in the SOAP body.
            ' n bytes grow to 4·ceil(n/3) characters; for example, 3000 bytes become 4000
            ' characters.
            Me.Invoke("SubmitClientDiagnostics", New Object() {userID, diagnosticsPackage})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubmitClientDiagnosticsAsync(ByVal userID As System.Guid, ByVal diagnosticsPackage() As Byte)
            ' Convenience overload. It cannot be used for overlapping uploads, since every call
            ' shares the Nothing state.
            Me.SubmitClientDiagnosticsAsync(userID, diagnosticsPackage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubmitClientDiagnosticsAsync(ByVal userID As System.Guid, ByVal diagnosticsPackage() As Byte, ByVal userState As Object)
            ' The same lazy, once-only creation of the callback as the other operations, with its
            ' own separate field.
            If (Me.SubmitClientDiagnosticsOperationCompleted Is Nothing) Then
                Me.SubmitClientDiagnosticsOperationCompleted = AddressOf Me.OnSubmitClientDiagnosticsOperationCompleted
            End If
            ' The async path finds the synchronous method's metadata by this name, so the base64
            ' encoding of diagnosticsPackage applies here too, even though this overload carries
            ' no attribute.
            Me.InvokeAsync("SubmitClientDiagnostics", New Object() {userID, diagnosticsPackage}, Me.SubmitClientDiagnosticsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays the end of an upload. There is no reply value to pass on.
        ''' </summary>
        Private Sub OnSubmitClientDiagnosticsOperationCompleted(ByVal arg As Object)
            ' Without a handler, a rejected upload is silently lost.
            If (Not (Me.SubmitClientDiagnosticsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Only the error, cancellation and userState reach the handler.
                RaiseEvent SubmitClientDiagnosticsCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SubmitClientDiagnosticsC"& _ 
            "ompressed", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SubmitClientDiagnosticsCompressed(ByVal userID As System.Guid, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal diagnosticsPackage() As Byte)
            ' The arguments have the same shape as SubmitClientDiagnostics; only the operation
            ' name differs. The proxy does not compress anything itself: it sends
            ' diagnosticsPackage exactly as given. The SOAP action string in the attribute is two
            ' literals joined with no gap, so editing the split must not add a space.
            Me.Invoke("SubmitClientDiagnosticsCompressed", New Object() {userID, diagnosticsPackage})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubmitClientDiagnosticsCompressedAsync(ByVal userID As System.Guid, ByVal diagnosticsPackage() As Byte)
            ' Forwards with a Nothing state, like the other short overloads.
            Me.SubmitClientDiagnosticsCompressedAsync(userID, diagnosticsPackage, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubmitClientDiagnosticsCompressedAsync(ByVal userID As System.Guid, ByVal diagnosticsPackage() As Byte, ByVal userState As Object)
            ' Caches the callback the first time this operation is called asynchronously.
            If (Me.SubmitClientDiagnosticsCompressedOperationCompleted Is Nothing) Then
                Me.SubmitClientDiagnosticsCompressedOperationCompleted = AddressOf Me.OnSubmitClientDiagnosticsCompressedOperationCompleted
            End If
            ' The userID Guid and the package travel in declared order.
            Me.InvokeAsync("SubmitClientDiagnosticsCompressed", New Object() {userID, diagnosticsPackage}, Me.SubmitClientDiagnosticsCompressedOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the compressed upload.
        ''' </summary>
        Private Sub OnSubmitClientDiagnosticsCompressedOperationCompleted(ByVal arg As Object)
            If (Not (Me.SubmitClientDiagnosticsCompressedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers see only the error, cancellation and userState, because the operation
                ' returns nothing.
                RaiseEvent SubmitClientDiagnosticsCompressedCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetPartnerships", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPartnerships() As System.Data.DataSet
            ' New Object(-1) {} builds a zero-length array, since an upper bound of -1 gives no
            ' elements. The operation takes no arguments.
            Dim results() As Object = Me.Invoke("GetPartnerships", New Object(-1) {})
            ' The first reply element is the DataSet. If the reply holds Nothing there, the cast
            ' yields Nothing rather than throwing, so callers should check before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPartnershipsAsync()
            ' Starts the fetch with no state object.
            Me.GetPartnershipsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPartnershipsAsync(ByVal userState As Object)
            ' First asynchronous fetch creates the callback; later ones reuse it.
            If (Me.GetPartnershipsOperationCompleted Is Nothing) Then
                Me.GetPartnershipsOperationCompleted = AddressOf Me.OnGetPartnershipsOperationCompleted
            End If
            ' Sends the same empty argument array as the blocking form.
            Me.InvokeAsync("GetPartnerships", New Object(-1) {}, Me.GetPartnershipsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the partnership DataSet to subscribers.
        ''' </summary>
        Private Sub OnGetPartnershipsOperationCompleted(ByVal arg As Object)
            ' Skips all work when no handler is attached.
            If (Not (Me.GetPartnershipsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the DataSet for the event args to expose. On error or
                ' cancellation, handlers should check those flags before reading the result.
                RaiseEvent GetPartnershipsCompleted(Me, New GetPartnershipsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdatePartnership", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdatePartnership(ByVal id As System.Guid, ByVal name As String, ByVal companyID As String, ByVal customerID As System.Guid, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal key() As Byte, ByVal permissions As String, ByVal isActive As Boolean) As Integer
            ' Seven arguments go in declared order: id, name, companyID, customerID, key,
            ' permissions, isActive. Reordering them would silently swap values on the wire. key
            ' is sent as base64 text because of its attribute.
            Dim results() As Object = Me.Invoke("UpdatePartnership", New Object() {id, name, companyID, customerID, key, permissions, isActive})
            ' The Integer comes from the first reply element. Under VB conversion rules, a Nothing
            ' there converts to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdatePartnershipAsync(ByVal id As System.Guid, ByVal name As String, ByVal companyID As String, ByVal customerID As System.Guid, ByVal key() As Byte, ByVal permissions As String, ByVal isActive As Boolean)
            ' Forwards all seven values with a Nothing state.
            Me.UpdatePartnershipAsync(id, name, companyID, customerID, key, permissions, isActive, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdatePartnershipAsync(ByVal id As System.Guid, ByVal name As String, ByVal companyID As String, ByVal customerID As System.Guid, ByVal key() As Byte, ByVal permissions As String, ByVal isActive As Boolean, ByVal userState As Object)
            ' The callback is cached once per proxy instance.
            If (Me.UpdatePartnershipOperationCompleted Is Nothing) Then
                Me.UpdatePartnershipOperationCompleted = AddressOf Me.OnUpdatePartnershipOperationCompleted
            End If
            ' The asynchronous form serializes key as base64 too, using the synchronous method's
            ' metadata found through the name string.
            Me.InvokeAsync("UpdatePartnership", New Object() {id, name, companyID, customerID, key, permissions, isActive}, Me.UpdatePartnershipOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays the update's Integer result to subscribers.
        ''' </summary>
        Private Sub OnUpdatePartnershipOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the result and any fault are dropped.
            If (Not (Me.UpdatePartnershipCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Integer reply; the error and cancellation flags travel
                ' alongside it.
                RaiseEvent UpdatePartnershipCompleted(Me, New UpdatePartnershipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/DeletePartnership", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeletePartnership(ByVal id As System.Guid) As Integer
            ' Only the partnership id is sent.
            Dim results() As Object = Me.Invoke("DeletePartnership", New Object() {id})
            ' The returned Integer is taken straight from the first reply element. A Nothing there
            ' becomes 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeletePartnershipAsync(ByVal id As System.Guid)
            ' Short overload; concurrent deletes through it share the Nothing state and so cannot
            ' overlap.
            Me.DeletePartnershipAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeletePartnershipAsync(ByVal id As System.Guid, ByVal userState As Object)
            ' Caches the delete callback on first use.
            If (Me.DeletePartnershipOperationCompleted Is Nothing) Then
                Me.DeletePartnershipOperationCompleted = AddressOf Me.OnDeletePartnershipOperationCompleted
            End If
            ' The single id goes in a one-element array.
            Me.InvokeAsync("DeletePartnership", New Object() {id}, Me.DeletePartnershipOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the delete.
        ''' </summary>
        Private Sub OnDeletePartnershipOperationCompleted(ByVal arg As Object)
            ' Checks for subscribers before building event args.
            If (Not (Me.DeletePartnershipCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the Integer reply and the status flags to the handler.
                RaiseEvent DeletePartnershipCompleted(Me, New DeletePartnershipCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetPendingPartnerUpdateQueueI"& _ 
            "temsCount", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPendingPartnerUpdateQueueItemsCount() As Integer
            ' No arguments, so an empty array is sent. The SOAP action in the attribute is split
            ' across two literals and joined without a gap.
            Dim results() As Object = Me.Invoke("GetPendingPartnerUpdateQueueItemsCount", New Object(-1) {})
            ' The count arrives as the first reply element and is cast to Integer. Nothing
            ' converts to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPendingPartnerUpdateQueueItemsCountAsync()
            ' Starts the count request with no state object.
            Me.GetPendingPartnerUpdateQueueItemsCountAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPendingPartnerUpdateQueueItemsCountAsync(ByVal userState As Object)
            ' The count operation's callback field is filled on first use.
            If (Me.GetPendingPartnerUpdateQueueItemsCountOperationCompleted Is Nothing) Then
                Me.GetPendingPartnerUpdateQueueItemsCountOperationCompleted = AddressOf Me.OnGetPendingPartnerUpdateQueueItemsCountOperationCompleted
            End If
            ' Uses the same empty argument array as the blocking call.
            Me.InvokeAsync("GetPendingPartnerUpdateQueueItemsCount", New Object(-1) {}, Me.GetPendingPartnerUpdateQueueItemsCountOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the pending count.
        ''' </summary>
        Private Sub OnGetPendingPartnerUpdateQueueItemsCountOperationCompleted(ByVal arg As Object)
            ' Does nothing when no handler is attached.
            If (Not (Me.GetPendingPartnerUpdateQueueItemsCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the count; the error and cancellation flags come with it.
                RaiseEvent GetPendingPartnerUpdateQueueItemsCountCompleted(Me, New GetPendingPartnerUpdateQueueItemsCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetPendingPartnerUpdateQueueI"& _ 
            "tems", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetPendingPartnerUpdateQueueItems() As System.Data.DataSet
            ' Fetches the queue items as a DataSet; no arguments are sent.
            Dim results() As Object = Me.Invoke("GetPendingPartnerUpdateQueueItems", New Object(-1) {})
            ' A Nothing reply element passes through the cast as Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetPendingPartnerUpdateQueueItemsAsync()
            ' Forwards with a Nothing state.
            Me.GetPendingPartnerUpdateQueueItemsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetPendingPartnerUpdateQueueItemsAsync(ByVal userState As Object)
            ' Creates the callback for this fetch once.
            If (Me.GetPendingPartnerUpdateQueueItemsOperationCompleted Is Nothing) Then
                Me.GetPendingPartnerUpdateQueueItemsOperationCompleted = AddressOf Me.OnGetPendingPartnerUpdateQueueItemsOperationCompleted
            End If
            ' Same empty argument array as the blocking form.
            Me.InvokeAsync("GetPendingPartnerUpdateQueueItems", New Object(-1) {}, Me.GetPendingPartnerUpdateQueueItemsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Hands the queue DataSet to subscribers.
        ''' </summary>
        Private Sub OnGetPendingPartnerUpdateQueueItemsOperationCompleted(ByVal arg As Object)
            ' Skips the event when nobody listens.
            If (Not (Me.GetPendingPartnerUpdateQueueItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the DataSet; handlers should check Error and Cancelled first.
                RaiseEvent GetPendingPartnerUpdateQueueItemsCompleted(Me, New GetPendingPartnerUpdateQueueItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ProcessPendingPartnerUpdateQue"& _ 
            "ueItems", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProcessPendingPartnerUpdateQueueItems(ByVal recordType As RecordType, ByVal queueItemIDs() As System.Guid) As Integer
            ' recordType is serialized as its enum member name, and queueItemIDs as a sequence of
            ' GUID elements. The proxy does no checking, so an empty or Nothing array is sent as
            ' given.
            Dim results() As Object = Me.Invoke("ProcessPendingPartnerUpdateQueueItems", New Object() {recordType, queueItemIDs})
            ' The Integer result is the first reply element. Nothing there converts to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ProcessPendingPartnerUpdateQueueItemsAsync(ByVal recordType As RecordType, ByVal queueItemIDs() As System.Guid)
            ' Forwards the record type and ids with a Nothing state.
            Me.ProcessPendingPartnerUpdateQueueItemsAsync(recordType, queueItemIDs, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ProcessPendingPartnerUpdateQueueItemsAsync(ByVal recordType As RecordType, ByVal queueItemIDs() As System.Guid, ByVal userState As Object)
            ' This operation's callback is cached on first call.
            If (Me.ProcessPendingPartnerUpdateQueueItemsOperationCompleted Is Nothing) Then
                Me.ProcessPendingPartnerUpdateQueueItemsOperationCompleted = AddressOf Me.OnProcessPendingPartnerUpdateQueueItemsOperationCompleted
            End If
            ' The argument order, recordType then queueItemIDs, must match the synchronous method.
            Me.InvokeAsync("ProcessPendingPartnerUpdateQueueItems", New Object() {recordType, queueItemIDs}, Me.ProcessPendingPartnerUpdateQueueItemsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays the processing result.
        ''' </summary>
        Private Sub OnProcessPendingPartnerUpdateQueueItemsOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the Integer result and any fault are lost.
            If (Not (Me.ProcessPendingPartnerUpdateQueueItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the Integer reply and the status flags on.
                RaiseEvent ProcessPendingPartnerUpdateQueueItemsCompleted(Me, New ProcessPendingPartnerUpdateQueueItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/DeletePendingPartnerUpdateQueu"& _ 
            "eItems", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DeletePendingPartnerUpdateQueueItems(ByVal recordType As RecordType, ByVal queueItemIDs() As System.Guid) As Integer
            ' Takes the same argument shape as ProcessPendingPartnerUpdateQueueItems; only the
            ' operation name differs. Both operations act on the ids given, so picking the wrong
            ' one changes what the service does with them.
            Dim results() As Object = Me.Invoke("DeletePendingPartnerUpdateQueueItems", New Object() {recordType, queueItemIDs})
            ' Integer from the first reply element. A Nothing there becomes 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DeletePendingPartnerUpdateQueueItemsAsync(ByVal recordType As RecordType, ByVal queueItemIDs() As System.Guid)
            ' Short overload with a Nothing state.
            Me.DeletePendingPartnerUpdateQueueItemsAsync(recordType, queueItemIDs, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DeletePendingPartnerUpdateQueueItemsAsync(ByVal recordType As RecordType, ByVal queueItemIDs() As System.Guid, ByVal userState As Object)
            ' Creates and caches the delete-items callback.
            If (Me.DeletePendingPartnerUpdateQueueItemsOperationCompleted Is Nothing) Then
                Me.DeletePendingPartnerUpdateQueueItemsOperationCompleted = AddressOf Me.OnDeletePendingPartnerUpdateQueueItemsOperationCompleted
            End If
            ' Sends recordType and queueItemIDs in declared order.
            Me.InvokeAsync("DeletePendingPartnerUpdateQueueItems", New Object() {recordType, queueItemIDs}, Me.DeletePendingPartnerUpdateQueueItemsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the queue deletion.
        ''' </summary>
        Private Sub OnDeletePendingPartnerUpdateQueueItemsOperationCompleted(ByVal arg As Object)
            ' Returns early when no handler is attached.
            If (Not (Me.DeletePendingPartnerUpdateQueueItemsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Forwards the Integer reply with the error, cancellation flag and userState.
                RaiseEvent DeletePendingPartnerUpdateQueueItemsCompleted(Me, New DeletePendingPartnerUpdateQueueItemsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SendData", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendData(ByVal toCompanyID As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal toAuthorization() As Byte, ByVal recordType As RecordType, ByVal ids() As System.Guid, ByVal serializedRecords()() As Byte) As DataExchangeResult
            ' Sends five arguments: the destination company, its authorization bytes as base64,
            ' the record type, the ids and the records, each record its own byte array. The proxy
            ' does not compare ids with serializedRecords; both are passed exactly as given.
            Dim results() As Object = Me.Invoke("SendData", New Object() {toCompanyID, toAuthorization, recordType, ids, serializedRecords})
            ' The first reply element is cast to DataExchangeResult.
            Return CType(results(0),DataExchangeResult)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendDataAsync(ByVal toCompanyID As String, ByVal toAuthorization() As Byte, ByVal recordType As RecordType, ByVal ids() As System.Guid, ByVal serializedRecords()() As Byte)
            ' Forwards all five values with a Nothing state.
            Me.SendDataAsync(toCompanyID, toAuthorization, recordType, ids, serializedRecords, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendDataAsync(ByVal toCompanyID As String, ByVal toAuthorization() As Byte, ByVal recordType As RecordType, ByVal ids() As System.Guid, ByVal serializedRecords()() As Byte, ByVal userState As Object)
            ' Caches the SendData callback on first asynchronous use.
            If (Me.SendDataOperationCompleted Is Nothing) Then
                Me.SendDataOperationCompleted = AddressOf Me.OnSendDataOperationCompleted
            End If
            ' The array of byte arrays is serialized element by element, with each inner array
            ' written as base64, following the synchronous method's metadata.
            Me.InvokeAsync("SendData", New Object() {toCompanyID, toAuthorization, recordType, ids, serializedRecords}, Me.SendDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Delivers the exchange result.
        ''' </summary>
        Private Sub OnSendDataOperationCompleted(ByVal arg As Object)
            ' Without a subscriber, the DataExchangeResult and any fault are discarded.
            If (Not (Me.SendDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the DataExchangeResult for the event args.
                RaiseEvent SendDataCompleted(Me, New SendDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SendStatusUpdate", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendStatusUpdate(ByVal toCompanyID As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal toAuthorization() As Byte, ByVal toOrderID As System.Guid, ByVal toDataSet As System.Data.DataSet, ByVal includeSignatures As Boolean, ByVal includeFileAttachments As Boolean, ByVal ignoreUpdateQueue As Boolean) As DataExchangeResult
            ' The whole DataSet is serialized into the request along with the three Boolean flags.
            ' The proxy reads none of the flags; it only passes them through in order.
            Dim results() As Object = Me.Invoke("SendStatusUpdate", New Object() {toCompanyID, toAuthorization, toOrderID, toDataSet, includeSignatures, includeFileAttachments, ignoreUpdateQueue})
            ' The DataExchangeResult is taken from the first reply element.
            Return CType(results(0),DataExchangeResult)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendStatusUpdateAsync(ByVal toCompanyID As String, ByVal toAuthorization() As Byte, ByVal toOrderID As System.Guid, ByVal toDataSet As System.Data.DataSet, ByVal includeSignatures As Boolean, ByVal includeFileAttachments As Boolean, ByVal ignoreUpdateQueue As Boolean)
            ' Forwards the seven values with a Nothing state.
            Me.SendStatusUpdateAsync(toCompanyID, toAuthorization, toOrderID, toDataSet, includeSignatures, includeFileAttachments, ignoreUpdateQueue, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendStatusUpdateAsync(ByVal toCompanyID As String, ByVal toAuthorization() As Byte, ByVal toOrderID As System.Guid, ByVal toDataSet As System.Data.DataSet, ByVal includeSignatures As Boolean, ByVal includeFileAttachments As Boolean, ByVal ignoreUpdateQueue As Boolean, ByVal userState As Object)
            ' The status update callback is created once and kept.
            If (Me.SendStatusUpdateOperationCompleted Is Nothing) Then
                Me.SendStatusUpdateOperationCompleted = AddressOf Me.OnSendStatusUpdateOperationCompleted
            End If
            ' The argument order must match the synchronous method exactly, because the three
            ' Booleans would silently trade places if reordered.
            Me.InvokeAsync("SendStatusUpdate", New Object() {toCompanyID, toAuthorization, toOrderID, toDataSet, includeSignatures, includeFileAttachments, ignoreUpdateQueue}, Me.SendStatusUpdateOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for the status update.
        ''' </summary>
        Private Sub OnSendStatusUpdateOperationCompleted(ByVal arg As Object)
            ' Skips the event when no handler is attached.
            If (Not (Me.SendStatusUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes the result and the status flags to subscribers.
                RaiseEvent SendStatusUpdateCompleted(Me, New SendStatusUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ReceiveData", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReceiveData(ByVal fromCompanyID As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal fromAuthorization() As Byte, ByVal recordType As RecordType, ByVal serializedRecords()() As Byte) As DataExchangeResult
            ' The inbound counterpart of SendData. fromCompanyID and fromAuthorization identify
            ' the sending side, and only the records travel, with no ids array.
            Dim results() As Object = Me.Invoke("ReceiveData", New Object() {fromCompanyID, fromAuthorization, recordType, serializedRecords})
            ' Casts the first reply element to DataExchangeResult.
            Return CType(results(0),DataExchangeResult)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ReceiveDataAsync(ByVal fromCompanyID As String, ByVal fromAuthorization() As Byte, ByVal recordType As RecordType, ByVal serializedRecords()() As Byte)
            ' Forwards with a Nothing state.
            Me.ReceiveDataAsync(fromCompanyID, fromAuthorization, recordType, serializedRecords, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ReceiveDataAsync(ByVal fromCompanyID As String, ByVal fromAuthorization() As Byte, ByVal recordType As RecordType, ByVal serializedRecords()() As Byte, ByVal userState As Object)
            ' The ReceiveData callback is cached on first use.
            If (Me.ReceiveDataOperationCompleted Is Nothing) Then
                Me.ReceiveDataOperationCompleted = AddressOf Me.OnReceiveDataOperationCompleted
            End If
            ' fromAuthorization is sent as base64 text, following the synchronous method's
            ' attribute.
            Me.InvokeAsync("ReceiveData", New Object() {fromCompanyID, fromAuthorization, recordType, serializedRecords}, Me.ReceiveDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Relays the ReceiveData outcome.
        ''' </summary>
        Private Sub OnReceiveDataOperationCompleted(ByVal arg As Object)
            ' If no one subscribed, the result and any error are lost.
            If (Not (Me.ReceiveDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataExchangeResult and the status flags reach the handler.
                RaiseEvent ReceiveDataCompleted(Me, New ReceiveDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ReceiveStatusUpdate", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ReceiveStatusUpdate(ByVal fromCompanyID As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal fromAuthorization() As Byte, ByVal fromDataSet As System.Data.DataSet) As DataExchangeResult
            ' Blocks the calling thread until the service replies, so calling it on a user
            ' interface thread stalls the interface for the whole round trip.
            Dim results() As Object = Me.Invoke("ReceiveStatusUpdate", New Object() {fromCompanyID, fromAuthorization, fromDataSet})
            ' The reply's first element is the DataExchangeResult returned to the caller.
            Return CType(results(0),DataExchangeResult)
        End Function
        
    End Class
    
End Namespace
