' Client-side SOAP proxy methods for a company administration web service, covering email sending,
' shipment submission, archived-row upkeep, duplicate-row merging, driver sort order, account
' activity and subscription queries, invoice numbering and file listings. Most operations come as
' three pieces: a blocking method, a short Async overload, and a full Async overload. The blocking
' method passes its arguments in declared order to the inherited Invoke and casts the first
' element of the returned array. The short Async overload supplies Nothing as userState and calls
' the full one, which calls InvokeAsync. Each full Async overload stores a callback delegate in a
' per-operation field on first use, and that callback turns the InvokeCompletedEventArgs it
' receives into the operation's Completed event. The operation name strings, argument order and
' SOAP attribute values must stay in step with the server contract, because the base class builds
' and reads messages from them.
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
        
        ''' <summary>
        ''' Starts RemoveAllEventsFromProcessing without blocking. It sends no service arguments,
        ''' only the caller's userState, which comes back unchanged in the completion event and is
        ''' how the base class tells overlapping calls apart.
        ''' </summary>
        Public Overloads Sub RemoveAllEventsFromProcessingAsync(ByVal userState As Object)
            ' The delegate field starts as Nothing, so the first async call creates the callback
            ' and later calls reuse it instead of allocating a new delegate each time.
            If (Me.RemoveAllEventsFromProcessingOperationCompleted Is Nothing) Then
                Me.RemoveAllEventsFromProcessingOperationCompleted = AddressOf Me.OnRemoveAllEventsFromProcessingOperationCompleted
            End If
            ' New Object(-1) {} is an empty array, since an upper bound of -1 means zero elements,
            ' which matches a web method with no parameters. InvokeAsync returns at once and later
            ' hands the stored delegate an InvokeCompletedEventArgs.
            Me.InvokeAsync("RemoveAllEventsFromProcessing", New Object(-1) {}, Me.RemoveAllEventsFromProcessingOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' The base class runs this callback when the call ends. Under the framework's event-based
        ''' async pattern it is posted through the AsyncOperation captured when InvokeAsync ran, so
        ''' in a UI application it runs on the thread that started the call.
        ''' </summary>
        Private Sub OnRemoveAllEventsFromProcessingOperationCompleted(ByVal arg As Object)
            ' The event's hidden backing field is Nothing while no handler is attached. In that
            ' case the outcome, including any server error, is dropped without notice.
            If (Not (Me.RemoveAllEventsFromProcessingCompletedEvent) Is Nothing) Then
                ' The base class passes InvokeCompletedEventArgs to this callback, so the cast
                ' from Object succeeds. Any other caller passing a different type would get an
                ' InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' This operation returns no value, so plain AsyncCompletedEventArgs carry only
                ' Error, Cancelled and UserState. Handlers must check Error before assuming the
                ' server did the work.
                RaiseEvent RemoveAllEventsFromProcessingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document/literal wrapped binding: the request body is one element named after the method
        ''' in the given namespace, with one child element per parameter. The action string is split
        ''' across two lines with &amp;, and the joined text must match the server's action exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SendEmailMessageWithPDFAt"& _ 
            "tachment", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendEmailMessageWithPDFAttachment(ByVal ToAddress As String, ByVal SubjectText As String, ByVal BodyText As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal Attachment() As Byte, ByVal filename As String)
            ' The Attachment bytes go out as base64 text because of the base64Binary mapping,
            ' which makes the payload about a third larger: a 3000-byte PDF becomes 4000
            ' characters. Invoke blocks until the reply arrives and throws on a SOAP fault or
            ' transport error. The returned array is ignored because the operation has no result.
            Me.Invoke("SendEmailMessageWithPDFAttachment", New Object() {ToAddress, SubjectText, BodyText, Attachment, filename})
        End Sub
        
        ''' <summary>
        ''' Overload without userState. Handlers then see UserState as Nothing and cannot tell this
        ''' call apart from others started the same way.
        ''' </summary>
        Public Overloads Sub SendEmailMessageWithPDFAttachmentAsync(ByVal ToAddress As String, ByVal SubjectText As String, ByVal BodyText As String, ByVal Attachment() As Byte, ByVal filename As String)
            ' Forwards with Nothing so that the delegate setup and the InvokeAsync call live in
            ' one place.
            Me.SendEmailMessageWithPDFAttachmentAsync(ToAddress, SubjectText, BodyText, Attachment, filename, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form. The argument array must list the five values in the same order as the
        ''' blocking version, because the base class matches them to the method's parameters by
        ''' position.
        ''' </summary>
        Public Overloads Sub SendEmailMessageWithPDFAttachmentAsync(ByVal ToAddress As String, ByVal SubjectText As String, ByVal BodyText As String, ByVal Attachment() As Byte, ByVal filename As String, ByVal userState As Object)
            ' There is one delegate field per operation, so completions of different operations
            ' never share a callback.
            If (Me.SendEmailMessageWithPDFAttachmentOperationCompleted Is Nothing) Then
                Me.SendEmailMessageWithPDFAttachmentOperationCompleted = AddressOf Me.OnSendEmailMessageWithPDFAttachmentOperationCompleted
            End If
            ' The base class keeps userState for the life of the call. Reusing the same
            ' non-Nothing object for a second overlapping call makes InvokeAsync throw, because
            ' the object has to identify one pending call, for example for CancelAsync.
            Me.InvokeAsync("SendEmailMessageWithPDFAttachment", New Object() {ToAddress, SubjectText, BodyText, Attachment, filename}, Me.SendEmailMessageWithPDFAttachmentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once per finished SendEmailMessageWithPDFAttachment call, whether it succeeded,
        ''' failed or was cancelled.
        ''' </summary>
        Private Sub OnSendEmailMessageWithPDFAttachmentOperationCompleted(ByVal arg As Object)
            ' Without subscribers, nothing is raised and a failed send goes unreported.
            If (Not (Me.SendEmailMessageWithPDFAttachmentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error holds any SOAP fault or network exception that the blocking form would
                ' have thrown.
                RaiseEvent SendEmailMessageWithPDFAttachmentCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding as the attachment send but with no binary part, so the message holds only
        ''' three text elements.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SendEmailMessage", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SendEmailMessage(ByVal ToAddress As String, ByVal SubjectText As String, ByVal BodyText As String)
            ' Blocks the calling thread for the full round trip. On a UI thread that freezes the
            ' window until the server answers, which the Async variants avoid.
            Me.Invoke("SendEmailMessage", New Object() {ToAddress, SubjectText, BodyText})
        End Sub
        
        ''' <summary>
        ''' Short form that leaves UserState as Nothing in the completion event.
        ''' </summary>
        Public Overloads Sub SendEmailMessageAsync(ByVal ToAddress As String, ByVal SubjectText As String, ByVal BodyText As String)
            Me.SendEmailMessageAsync(ToAddress, SubjectText, BodyText, Nothing)
        End Sub
        
        ''' <summary>
        ''' The three strings must stay in ToAddress, SubjectText, BodyText order to line up with
        ''' the server's parameters.
        ''' </summary>
        Public Overloads Sub SendEmailMessageAsync(ByVal ToAddress As String, ByVal SubjectText As String, ByVal BodyText As String, ByVal userState As Object)
            ' Lazy creation of the callback, matching the other operations.
            If (Me.SendEmailMessageOperationCompleted Is Nothing) Then
                Me.SendEmailMessageOperationCompleted = AddressOf Me.OnSendEmailMessageOperationCompleted
            End If
            ' Returns before the message is sent. Completion arrives later through
            ' OnSendEmailMessageOperationCompleted.
            Me.InvokeAsync("SendEmailMessage", New Object() {ToAddress, SubjectText, BodyText}, Me.SendEmailMessageOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the base-class result into the public SendEmailMessageCompleted event.
        ''' </summary>
        Private Sub OnSendEmailMessageOperationCompleted(ByVal arg As Object)
            ' Skips all work when no handler is attached.
            If (Not (Me.SendEmailMessageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No result value exists, so only error, cancellation and state are forwarded.
                RaiseEvent SendEmailMessageCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The second piece of the action string is empty, so the action ends with the method name,
        ''' like the others in this class.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SubmitShipmentForProcessing"& _ 
            "", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SubmitShipmentForProcessing(ByVal itemID As System.Guid, ByVal eventType As Events)
            ' itemID travels as a Guid element. eventType is an Events enumeration value, which
            ' XmlSerializer writes by member name rather than number, so client and server must
            ' agree on the member names.
            Me.Invoke("SubmitShipmentForProcessing", New Object() {itemID, eventType})
        End Sub
        
        ''' <summary>
        ''' Short form that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub SubmitShipmentForProcessingAsync(ByVal itemID As System.Guid, ByVal eventType As Events)
            Me.SubmitShipmentForProcessingAsync(itemID, eventType, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form. The Guid and the enumeration value are boxed into the argument array in
        ''' the same order as the blocking call.
        ''' </summary>
        Public Overloads Sub SubmitShipmentForProcessingAsync(ByVal itemID As System.Guid, ByVal eventType As Events, ByVal userState As Object)
            ' First use creates the callback delegate, and later calls reuse it.
            If (Me.SubmitShipmentForProcessingOperationCompleted Is Nothing) Then
                Me.SubmitShipmentForProcessingOperationCompleted = AddressOf Me.OnSubmitShipmentForProcessingOperationCompleted
            End If
            ' Returns at once. Server-side failures show up only in the completion event's Error.
            Me.InvokeAsync("SubmitShipmentForProcessing", New Object() {itemID, eventType}, Me.SubmitShipmentForProcessingOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the finished SubmitShipmentForProcessing call into its public event.
        ''' </summary>
        Private Sub OnSubmitShipmentForProcessingOperationCompleted(ByVal arg As Object)
            ' The outcome is discarded when nothing is subscribed.
            If (Not (Me.SubmitShipmentForProcessingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operation, so no Results are passed on.
                RaiseEvent SubmitShipmentForProcessingCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Document/literal wrapped binding with a single string parameter and an Integer reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetArchivedRowInfo", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetArchivedRowInfo(ByVal tableName As String) As Integer
            ' results holds the deserialized return values of the reply. For this method only
            ' index 0 is used.
            Dim results() As Object = Me.Invoke("GetArchivedRowInfo", New Object() {tableName})
            ' CType unboxes the Integer that the serializer produced from the reply's return
            ' element.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Short form with no caller state.
        ''' </summary>
        Public Overloads Sub GetArchivedRowInfoAsync(ByVal tableName As String)
            Me.GetArchivedRowInfoAsync(tableName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form. The table name is the only service argument.
        ''' </summary>
        Public Overloads Sub GetArchivedRowInfoAsync(ByVal tableName As String, ByVal userState As Object)
            ' Lazy creation of the callback, as in the other operations.
            If (Me.GetArchivedRowInfoOperationCompleted Is Nothing) Then
                Me.GetArchivedRowInfoOperationCompleted = AddressOf Me.OnGetArchivedRowInfoOperationCompleted
            End If
            ' The reply's Integer stays inside the base class's Results array until the completion
            ' callback runs.
            Me.InvokeAsync("GetArchivedRowInfo", New Object() {tableName}, Me.GetArchivedRowInfoOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for GetArchivedRowInfo, which has a return value.
        ''' </summary>
        Private Sub OnGetArchivedRowInfoOperationCompleted(ByVal arg As Object)
            ' No handler, no work. The fetched Integer is then lost.
            If (Not (Me.GetArchivedRowInfoCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Unlike the void operations, this wraps the whole invokeArgs.Results array in a
                ' dedicated EventArgs type, so handlers can read the returned Integer along with
                ' Error and Cancelled.
                RaiseEvent GetArchivedRowInfoCompleted(Me, New GetArchivedRowInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same binding shape as GetArchivedRowInfo: one string in, one Integer out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PurgeArchivedRows", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PurgeArchivedRows(ByVal tableName As String) As Integer
            ' Blocks until the server finishes and throws on any fault, so no Integer is returned
            ' when the server reports an error.
            Dim results() As Object = Me.Invoke("PurgeArchivedRows", New Object() {tableName})
            ' The Integer reply is returned unchanged. Its meaning is decided by the server.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Short form without userState.
        ''' </summary>
        Public Overloads Sub PurgeArchivedRowsAsync(ByVal tableName As String)
            Me.PurgeArchivedRowsAsync(tableName, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form that forwards tableName and the caller's state.
        ''' </summary>
        Public Overloads Sub PurgeArchivedRowsAsync(ByVal tableName As String, ByVal userState As Object)
            If (Me.PurgeArchivedRowsOperationCompleted Is Nothing) Then
                Me.PurgeArchivedRowsOperationCompleted = AddressOf Me.OnPurgeArchivedRowsOperationCompleted
            End If
            ' The result reaches callers only through PurgeArchivedRowsCompleted.
            Me.InvokeAsync("PurgeArchivedRows", New Object() {tableName}, Me.PurgeArchivedRowsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for PurgeArchivedRows.
        ''' </summary>
        Private Sub OnPurgeArchivedRowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.PurgeArchivedRowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is handed on whole, and its first element holds the server's Integer.
                RaiseEvent PurgeArchivedRowsCompleted(Me, New PurgeArchivedRowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Takes a table name, one master Guid and an array of Guids, all sent as child elements of
        ''' one wrapped request element.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/NormalizeDuplicateRows", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub NormalizeDuplicateRows(ByVal tableName As String, ByVal masterId As System.Guid, ByVal duplicateIds() As System.Guid)
            ' duplicateIds is written as a nested list of Guid elements. An empty array sends an
            ' empty list, and the order of the list is kept in the XML.
            Me.Invoke("NormalizeDuplicateRows", New Object() {tableName, masterId, duplicateIds})
        End Sub
        
        ''' <summary>
        ''' Short form that passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub NormalizeDuplicateRowsAsync(ByVal tableName As String, ByVal masterId As System.Guid, ByVal duplicateIds() As System.Guid)
            Me.NormalizeDuplicateRowsAsync(tableName, masterId, duplicateIds, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form. The three values keep the blocking method's order.
        ''' </summary>
        Public Overloads Sub NormalizeDuplicateRowsAsync(ByVal tableName As String, ByVal masterId As System.Guid, ByVal duplicateIds() As System.Guid, ByVal userState As Object)
            If (Me.NormalizeDuplicateRowsOperationCompleted Is Nothing) Then
                Me.NormalizeDuplicateRowsOperationCompleted = AddressOf Me.OnNormalizeDuplicateRowsOperationCompleted
            End If
            ' Returns at once. The merge outcome is reported only through the completion event.
            Me.InvokeAsync("NormalizeDuplicateRows", New Object() {tableName, masterId, duplicateIds}, Me.NormalizeDuplicateRowsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for NormalizeDuplicateRows.
        ''' </summary>
        Private Sub OnNormalizeDuplicateRowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.NormalizeDuplicateRowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operation, so only Error, Cancelled and UserState reach handlers.
                RaiseEvent NormalizeDuplicateRowsCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The action string is split mid-word across two lines. Only the joined text matters to
        ''' the server.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateTrackingDriverSortOrde"& _ 
            "r", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateTrackingDriverSortOrder(ByVal list() As String)
            ' The string array is serialized element by element in array order, so the server
            ' receives the entries in exactly the order the caller built them.
            Me.Invoke("UpdateTrackingDriverSortOrder", New Object() {list})
        End Sub
        
        ''' <summary>
        ''' Short form without caller state.
        ''' </summary>
        Public Overloads Sub UpdateTrackingDriverSortOrderAsync(ByVal list() As String)
            Me.UpdateTrackingDriverSortOrderAsync(list, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form that forwards the array and userState.
        ''' </summary>
        Public Overloads Sub UpdateTrackingDriverSortOrderAsync(ByVal list() As String, ByVal userState As Object)
            If (Me.UpdateTrackingDriverSortOrderOperationCompleted Is Nothing) Then
                Me.UpdateTrackingDriverSortOrderOperationCompleted = AddressOf Me.OnUpdateTrackingDriverSortOrderOperationCompleted
            End If
            ' The array is referenced in the argument array, not copied, so changing it before the
            ' request is written could change what is sent.
            Me.InvokeAsync("UpdateTrackingDriverSortOrder", New Object() {list}, Me.UpdateTrackingDriverSortOrderOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for UpdateTrackingDriverSortOrder.
        ''' </summary>
        Private Sub OnUpdateTrackingDriverSortOrderOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateTrackingDriverSortOrderCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No return value, so the plain AsyncCompletedEventArgs is used.
                RaiseEvent UpdateTrackingDriverSortOrderCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' String array in, string array out. The action string is split across two lines.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ComputeElegantPairForServerT"& _ 
            "ables", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ComputeElegantPairForServerTables(ByVal tableNames() As String) As String()
            ' tableNames is sent as one array parameter. The reply's single return element is read
            ' from results(0).
            Dim results() As Object = Me.Invoke("ComputeElegantPairForServerTables", New Object() {tableNames})
            ' The reply array's length and contents come from the server, not from tableNames.
            Return CType(results(0),String())
        End Function
        
        ''' <summary>
        ''' Short form with Nothing as userState.
        ''' </summary>
        Public Overloads Sub ComputeElegantPairForServerTablesAsync(ByVal tableNames() As String)
            Me.ComputeElegantPairForServerTablesAsync(tableNames, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form.
        ''' </summary>
        Public Overloads Sub ComputeElegantPairForServerTablesAsync(ByVal tableNames() As String, ByVal userState As Object)
            If (Me.ComputeElegantPairForServerTablesOperationCompleted Is Nothing) Then
                Me.ComputeElegantPairForServerTablesOperationCompleted = AddressOf Me.OnComputeElegantPairForServerTablesOperationCompleted
            End If
            ' The returned array reaches callers only through the completion event.
            Me.InvokeAsync("ComputeElegantPairForServerTables", New Object() {tableNames}, Me.ComputeElegantPairForServerTablesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for ComputeElegantPairForServerTables.
        ''' </summary>
        Private Sub OnComputeElegantPairForServerTablesOperationCompleted(ByVal arg As Object)
            If (Not (Me.ComputeElegantPairForServerTablesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps Results in the operation's own EventArgs type so handlers can read the
                ' returned String array.
                RaiseEvent ComputeElegantPairForServerTablesCompleted(Me, New ComputeElegantPairForServerTablesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two Date parameters and a DataSet reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetAccountActivity", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetAccountActivity(ByVal StartDate As Date, ByVal EndDate As Date) As System.Data.DataSet
            ' The Dates are sent as XML dateTime text, so their Kind can affect which instant the
            ' server sees.
            Dim results() As Object = Me.Invoke("GetAccountActivity", New Object() {StartDate, EndDate})
            ' The DataSet is rebuilt on the client from the schema and data carried in the reply.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Short form without userState.
        ''' </summary>
        Public Overloads Sub GetAccountActivityAsync(ByVal StartDate As Date, ByVal EndDate As Date)
            Me.GetAccountActivityAsync(StartDate, EndDate, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form that keeps StartDate before EndDate.
        ''' </summary>
        Public Overloads Sub GetAccountActivityAsync(ByVal StartDate As Date, ByVal EndDate As Date, ByVal userState As Object)
            If (Me.GetAccountActivityOperationCompleted Is Nothing) Then
                Me.GetAccountActivityOperationCompleted = AddressOf Me.OnGetAccountActivityOperationCompleted
            End If
            ' Starts the request and returns. The DataSet arrives later in
            ' GetAccountActivityCompleted.
            Me.InvokeAsync("GetAccountActivity", New Object() {StartDate, EndDate}, Me.GetAccountActivityOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for GetAccountActivity.
        ''' </summary>
        Private Sub OnGetAccountActivityOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetAccountActivityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed whole. Its first element is the deserialized DataSet.
                RaiseEvent GetAccountActivityCompleted(Me, New GetAccountActivityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No parameters. The empty second piece of the action string adds nothing to it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/Get12MonthsAccountActivity"& _ 
            "", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Get12MonthsAccountActivity() As System.Data.DataSet
            ' Empty argument array, as with RemoveAllEventsFromProcessing. Any date range is
            ' chosen by the server.
            Dim results() As Object = Me.Invoke("Get12MonthsAccountActivity", New Object(-1) {})
            ' Casts the single reply element to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Short form. There are no service arguments, only Nothing as state.
        ''' </summary>
        Public Overloads Sub Get12MonthsAccountActivityAsync()
            Me.Get12MonthsAccountActivityAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form with no service arguments.
        ''' </summary>
        Public Overloads Sub Get12MonthsAccountActivityAsync(ByVal userState As Object)
            If (Me.Get12MonthsAccountActivityOperationCompleted Is Nothing) Then
                Me.Get12MonthsAccountActivityOperationCompleted = AddressOf Me.OnGet12MonthsAccountActivityOperationCompleted
            End If
            ' Same empty-array convention as the blocking call.
            Me.InvokeAsync("Get12MonthsAccountActivity", New Object(-1) {}, Me.Get12MonthsAccountActivityOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for Get12MonthsAccountActivity.
        ''' </summary>
        Private Sub OnGet12MonthsAccountActivityOperationCompleted(ByVal arg As Object)
            If (Not (Me.Get12MonthsAccountActivityCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the DataSet result to handlers through the operation's own EventArgs type.
                RaiseEvent Get12MonthsAccountActivityCompleted(Me, New Get12MonthsAccountActivityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Two Dates in, one Integer out, using the same wrapped binding.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/AccountSubscriptionLevel", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountSubscriptionLevel(ByVal StartDate As Date, ByVal EndDate As Date) As Integer
            ' StartDate and EndDate are boxed in this order, which must match the server's
            ' parameter order.
            Dim results() As Object = Me.Invoke("AccountSubscriptionLevel", New Object() {StartDate, EndDate})
            ' Unboxes the Integer reply. Its meaning is defined by the server.
            Return CType(results(0),Integer)
        End Function
        
        ''' <summary>
        ''' Short form without userState.
        ''' </summary>
        Public Overloads Sub AccountSubscriptionLevelAsync(ByVal StartDate As Date, ByVal EndDate As Date)
            Me.AccountSubscriptionLevelAsync(StartDate, EndDate, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form.
        ''' </summary>
        Public Overloads Sub AccountSubscriptionLevelAsync(ByVal StartDate As Date, ByVal EndDate As Date, ByVal userState As Object)
            If (Me.AccountSubscriptionLevelOperationCompleted Is Nothing) Then
                Me.AccountSubscriptionLevelOperationCompleted = AddressOf Me.OnAccountSubscriptionLevelOperationCompleted
            End If
            ' Returns at once. The Integer is delivered in AccountSubscriptionLevelCompleted.
            Me.InvokeAsync("AccountSubscriptionLevel", New Object() {StartDate, EndDate}, Me.AccountSubscriptionLevelOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for AccountSubscriptionLevel.
        ''' </summary>
        Private Sub OnAccountSubscriptionLevelOperationCompleted(ByVal arg As Object)
            If (Not (Me.AccountSubscriptionLevelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Carries the Integer reply inside Results.
                RaiseEvent AccountSubscriptionLevelCompleted(Me, New AccountSubscriptionLevelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' No parameters. Returns a Long, a 64-bit value.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetInvoiceNumber", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetInvoiceNumber() As Long
            ' Empty argument array. The reply's return element is read as a 64-bit integer.
            Dim results() As Object = Me.Invoke("GetInvoiceNumber", New Object(-1) {})
            ' CType unboxes to Long. Narrowing it to Integer elsewhere could overflow once values
            ' pass 2147483647.
            Return CType(results(0),Long)
        End Function
        
        ''' <summary>
        ''' Short form with no service arguments.
        ''' </summary>
        Public Overloads Sub GetInvoiceNumberAsync()
            Me.GetInvoiceNumberAsync(Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form.
        ''' </summary>
        Public Overloads Sub GetInvoiceNumberAsync(ByVal userState As Object)
            If (Me.GetInvoiceNumberOperationCompleted Is Nothing) Then
                Me.GetInvoiceNumberOperationCompleted = AddressOf Me.OnGetInvoiceNumberOperationCompleted
            End If
            ' The invoice number arrives later through GetInvoiceNumberCompleted.
            Me.InvokeAsync("GetInvoiceNumber", New Object(-1) {}, Me.GetInvoiceNumberOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for GetInvoiceNumber.
        ''' </summary>
        Private Sub OnGetInvoiceNumberOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetInvoiceNumberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results carries the Long, and the dedicated EventArgs type exposes it to
                ' handlers.
                RaiseEvent GetInvoiceNumberCompleted(Me, New GetInvoiceNumberCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a single Long and expects no result.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SetInvoiceNumber", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SetInvoiceNumber(ByVal number As Long)
            ' Blocks until the server confirms. Errors surface as exceptions from Invoke.
            Me.Invoke("SetInvoiceNumber", New Object() {number})
        End Sub
        
        ''' <summary>
        ''' Short form without caller state.
        ''' </summary>
        Public Overloads Sub SetInvoiceNumberAsync(ByVal number As Long)
            Me.SetInvoiceNumberAsync(number, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form that sends number with the caller's state.
        ''' </summary>
        Public Overloads Sub SetInvoiceNumberAsync(ByVal number As Long, ByVal userState As Object)
            If (Me.SetInvoiceNumberOperationCompleted Is Nothing) Then
                Me.SetInvoiceNumberOperationCompleted = AddressOf Me.OnSetInvoiceNumberOperationCompleted
            End If
            ' Returns before the server has stored anything. Only the completion event confirms
            ' the outcome.
            Me.InvokeAsync("SetInvoiceNumber", New Object() {number}, Me.SetInvoiceNumberOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for SetInvoiceNumber.
        ''' </summary>
        Private Sub OnSetInvoiceNumberOperationCompleted(ByVal arg As Object)
            If (Not (Me.SetInvoiceNumberCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Void operation, so only Error, Cancelled and UserState are forwarded.
                RaiseEvent SetInvoiceNumberCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' One Guid in, one DataSet out.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetOrderFileList", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetOrderFileList(ByVal TrackingID As System.Guid) As System.Data.DataSet
            ' TrackingID is sent as a Guid element, and the reply's DataSet is at index 0.
            Dim results() As Object = Me.Invoke("GetOrderFileList", New Object() {TrackingID})
            ' Casts the deserialized reply to DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Short form without userState.
        ''' </summary>
        Public Overloads Sub GetOrderFileListAsync(ByVal TrackingID As System.Guid)
            Me.GetOrderFileListAsync(TrackingID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form.
        ''' </summary>
        Public Overloads Sub GetOrderFileListAsync(ByVal TrackingID As System.Guid, ByVal userState As Object)
            If (Me.GetOrderFileListOperationCompleted Is Nothing) Then
                Me.GetOrderFileListOperationCompleted = AddressOf Me.OnGetOrderFileListOperationCompleted
            End If
            ' The DataSet arrives later through GetOrderFileListCompleted.
            Me.InvokeAsync("GetOrderFileList", New Object() {TrackingID}, Me.GetOrderFileListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for GetOrderFileList.
        ''' </summary>
        Private Sub OnGetOrderFileListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetOrderFileListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the Results array so handlers can read the returned DataSet.
                RaiseEvent GetOrderFileListCompleted(Me, New GetOrderFileListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Same shape as GetOrderFileList but keyed by a user Guid.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetUserFileList", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserFileList(ByVal UserID As System.Guid) As System.Data.DataSet
            ' UserID is the only argument, and index 0 of the reply holds the DataSet.
            Dim results() As Object = Me.Invoke("GetUserFileList", New Object() {UserID})
            ' Casts the reply element to DataSet for the caller.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        ''' <summary>
        ''' Short form with Nothing as userState.
        ''' </summary>
        Public Overloads Sub GetUserFileListAsync(ByVal UserID As System.Guid)
            Me.GetUserFileListAsync(UserID, Nothing)
        End Sub
        
        ''' <summary>
        ''' Full async form.
        ''' </summary>
        Public Overloads Sub GetUserFileListAsync(ByVal UserID As System.Guid, ByVal userState As Object)
            If (Me.GetUserFileListOperationCompleted Is Nothing) Then
                Me.GetUserFileListOperationCompleted = AddressOf Me.OnGetUserFileListOperationCompleted
            End If
            ' Returns at once. The file list is delivered in GetUserFileListCompleted.
            Me.InvokeAsync("GetUserFileList", New Object() {UserID}, Me.GetUserFileListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion for GetUserFileList.
        ''' </summary>
        Private Sub OnGetUserFileListOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserFileListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is handed on whole, so handlers read the DataSet through the operation's
                ' own EventArgs type.
                RaiseEvent GetUserFileListCompleted(Me, New GetUserFileListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
