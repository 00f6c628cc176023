' Wraps a remote SOAP web service so each server operation can be called either blocking or
' through an event-based callback. For every operation, a synchronous method hands its arguments
' to the base class Invoke and casts the first returned element. Two Async overloads start the
' same request through InvokeAsync and create one shared completion delegate on first use. A
' private handler turns the base class's completion arguments into a typed Completed event. The
' operation name string given to Invoke and InvokeAsync must match the method carrying the SOAP
' attribute, and the argument array must follow that method's parameter order.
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
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTableData", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTableData(ByVal tableName As String, ByVal syncVersion As Long, ByVal maxRecords As Integer, ByVal maxCreationDate As Date, ByVal clientVersion As Integer) As System.Data.DataSet
            ' Invoke blocks until the response arrives and serializes the array elements by
            ' position as the wrapped request's child elements, named after this method's
            ' parameters. A SOAP fault surfaces as a SoapException and a transport failure as a
            ' WebException, not as a return value. The string "GetTableData" must equal this
            ' method's name, because the base class finds the SOAP attribute by looking the method
            ' up under that name.
            Dim results() As Object = Me.Invoke("GetTableData", New Object() {tableName, syncVersion, maxRecords, maxCreationDate, clientVersion})
            ' results(0) holds the deserialized return element; if the server sent no DataSet,
            ' CType yields Nothing, so callers should check before reading tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTableDataAsync(ByVal tableName As String, ByVal syncVersion As Long, ByVal maxRecords As Integer, ByVal maxCreationDate As Date, ByVal clientVersion As Integer)
            ' Passing Nothing as userState means handlers cannot use UserState to tell this call's
            ' completion apart from other GetTableData calls running at the same time.
            Me.GetTableDataAsync(tableName, syncVersion, maxRecords, maxCreationDate, clientVersion, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTableDataAsync(ByVal tableName As String, ByVal syncVersion As Long, ByVal maxRecords As Integer, ByVal maxCreationDate As Date, ByVal clientVersion As Integer, ByVal userState As Object)
            ' The delegate is created only on first use and then reused, so every asynchronous
            ' GetTableData call on this instance shares one callback pointing at
            ' OnGetTableDataOperationCompleted.
            If (Me.GetTableDataOperationCompleted Is Nothing) Then
                Me.GetTableDataOperationCompleted = AddressOf Me.OnGetTableDataOperationCompleted
            End If
            ' InvokeAsync returns at once. Errors and cancellation are not thrown here; they
            ' arrive later inside the completion arguments. The callback is posted through the
            ' synchronization context that is current when this call is made, so a UI thread that
            ' starts the call also receives the event.
            Me.InvokeAsync("GetTableData", New Object() {tableName, syncVersion, maxRecords, maxCreationDate, clientVersion}, Me.GetTableDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each finished GetTableData request. arg is the InvokeCompletedEventArgs
        ''' the base class passes to its completion callback, which is why a direct CType is enough.
        ''' </summary>
        Private Sub OnGetTableDataOperationCompleted(ByVal arg As Object)
            ' GetTableDataCompletedEvent is the backing delegate Visual Basic creates for the
            ' GetTableDataCompleted event. When nobody has subscribed it is Nothing, and the
            ' finished result is dropped without any notice.
            If (Not (Me.GetTableDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and UserState are copied straight through. A failed request
                ' therefore still raises the event, with Error set in place of a usable result.
                RaiseEvent GetTableDataCompleted(Me, New GetTableDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetColumnData", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetColumnData(ByVal tableName As String, ByVal columnName As String, ByVal minSyncVersion As Long, ByVal maxSyncVersion As Long, ByVal maxRecords As Integer) As System.Data.DataTable
            ' All five values travel in this order. minSyncVersion and maxSyncVersion are both
            ' Long, so swapping them here would compile but send each value under the other's
            ' element name.
            Dim results() As Object = Me.Invoke("GetColumnData", New Object() {tableName, columnName, minSyncVersion, maxSyncVersion, maxRecords})
            ' The operation returns a bare DataTable rather than a DataSet; CType yields Nothing
            ' if the response carried no table.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetColumnDataAsync(ByVal tableName As String, ByVal columnName As String, ByVal minSyncVersion As Long, ByVal maxSyncVersion As Long, ByVal maxRecords As Integer)
            ' Equivalent to calling the six-argument overload with no user state.
            Me.GetColumnDataAsync(tableName, columnName, minSyncVersion, maxSyncVersion, maxRecords, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetColumnDataAsync(ByVal tableName As String, ByVal columnName As String, ByVal minSyncVersion As Long, ByVal maxSyncVersion As Long, ByVal maxRecords As Integer, ByVal userState As Object)
            ' Two threads racing through this check would each assign a delegate bound to the same
            ' handler, so whichever assignment survives dispatches the same way.
            If (Me.GetColumnDataOperationCompleted Is Nothing) Then
                Me.GetColumnDataOperationCompleted = AddressOf Me.OnGetColumnDataOperationCompleted
            End If
            ' The argument array must mirror the synchronous GetColumnData call exactly, because
            ' both calls are mapped through the same method metadata under the name
            ' "GetColumnData".
            Me.InvokeAsync("GetColumnData", New Object() {tableName, columnName, minSyncVersion, maxSyncVersion, maxRecords}, Me.GetColumnDataOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetColumnDataOperationCompleted(ByVal arg As Object)
            ' With no subscriber to GetColumnDataCompleted, the DataTable from an asynchronous
            ' call is discarded.
            If (Not (Me.GetColumnDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataTable reaches subscribers only through GetColumnDataCompletedEventArgs,
                ' which is built from the raw Results array.
                RaiseEvent GetColumnDataCompleted(Me, New GetColumnDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDataRow", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDataRow(ByVal tableName As String, ByVal id As String) As System.Data.DataTable
            ' id is sent as a String, whereas GetDataRows takes Guid values, so for this operation
            ' the caller decides how the identifier is formatted.
            Dim results() As Object = Me.Invoke("GetDataRow", New Object() {tableName, id})
            ' The result is cast to DataTable; a response without a table yields Nothing rather
            ' than an empty table.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDataRowAsync(ByVal tableName As String, ByVal id As String)
            ' Convenience overload that starts GetDataRow with no user state.
            Me.GetDataRowAsync(tableName, id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDataRowAsync(ByVal tableName As String, ByVal id As String, ByVal userState As Object)
            If (Me.GetDataRowOperationCompleted Is Nothing) Then
                Me.GetDataRowOperationCompleted = AddressOf Me.OnGetDataRowOperationCompleted
            End If
            ' tableName and id are placed in the same order as in the synchronous GetDataRow,
            ' which keeps both calls consistent with one parameter list.
            Me.InvokeAsync("GetDataRow", New Object() {tableName, id}, Me.GetDataRowOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDataRowOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDataRowCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results from the base class are passed into GetDataRowCompletedEventArgs
                ' unchanged, and the handler extracts the table from there.
                RaiseEvent GetDataRowCompleted(Me, New GetDataRowCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDataRows", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetDataRows(ByVal tableName As String, ByVal columnNames() As String, ByVal ids() As System.Guid) As System.Data.DataTable
            ' columnNames and ids are arrays serialized as sequences inside their parameter
            ' elements. The argument array holds references to the caller's arrays, not copies,
            ' and serialization reads them during this blocking call.
            Dim results() As Object = Me.Invoke("GetDataRows", New Object() {tableName, columnNames, ids})
            ' The cast expects a DataTable. Any other element type in results(0) would raise an
            ' InvalidCastException here, after the network call has already succeeded.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetDataRowsAsync(ByVal tableName As String, ByVal columnNames() As String, ByVal ids() As System.Guid)
            ' Convenience overload with no user state; the caller's columnNames and ids arrays are
            ' forwarded as the same references.
            Me.GetDataRowsAsync(tableName, columnNames, ids, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetDataRowsAsync(ByVal tableName As String, ByVal columnNames() As String, ByVal ids() As System.Guid, ByVal userState As Object)
            If (Me.GetDataRowsOperationCompleted Is Nothing) Then
                Me.GetDataRowsOperationCompleted = AddressOf Me.OnGetDataRowsOperationCompleted
            End If
            ' The argument array keeps references to columnNames and ids, so changing those arrays
            ' before the completion event fires can affect what is sent.
            Me.InvokeAsync("GetDataRows", New Object() {tableName, columnNames, ids}, Me.GetDataRowsOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetDataRowsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetDataRowsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GetDataRowsCompletedEventArgs receives the same four values as the other typed
                ' completions, so handlers follow a single pattern: check Error and Cancelled,
                ' then read the result.
                RaiseEvent GetDataRowsCompleted(Me, New GetDataRowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/TablesToSync", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TablesToSync(ByVal tableSyncVersionList() As String) As String()
            ' The whole String array is one argument, so it is wrapped inside a one-element Object
            ' array. Without that wrapper, the elements could be taken as separate parameters.
            Dim results() As Object = Me.Invoke("TablesToSync", New Object() {tableSyncVersionList})
            ' The response array is returned as the service sent it. A missing element yields
            ' Nothing, which callers must tell apart from an empty array.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub TablesToSyncAsync(ByVal tableSyncVersionList() As String)
            ' Forwards to the two-argument overload with Nothing as user state.
            Me.TablesToSyncAsync(tableSyncVersionList, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TablesToSyncAsync(ByVal tableSyncVersionList() As String, ByVal userState As Object)
            If (Me.TablesToSyncOperationCompleted Is Nothing) Then
                Me.TablesToSyncOperationCompleted = AddressOf Me.OnTablesToSyncOperationCompleted
            End If
            ' New Object() {tableSyncVersionList} again wraps the String array as a single
            ' parameter, matching the synchronous TablesToSync.
            Me.InvokeAsync("TablesToSync", New Object() {tableSyncVersionList}, Me.TablesToSyncOperationCompleted, userState)
        End Sub
        
        Private Sub OnTablesToSyncOperationCompleted(ByVal arg As Object)
            If (Not (Me.TablesToSyncCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned String array reaches handlers through
                ' TablesToSyncCompletedEventArgs, built from invokeArgs.Results.
                RaiseEvent TablesToSyncCompleted(Me, New TablesToSyncCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTableMarkers", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTableMarkers(ByVal tableName As String, ByVal lastModifiedDate As Date, ByVal maxRecords As Integer) As String
            ' Date is a value type, so passing Nothing for lastModifiedDate sends
            ' DateTime.MinValue (year 1) instead of leaving the element out.
            Dim results() As Object = Me.Invoke("GetTableMarkers", New Object() {tableName, lastModifiedDate, maxRecords})
            ' The operation returns one String; if the response carried no value, CType yields
            ' Nothing.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTableMarkersAsync(ByVal tableName As String, ByVal lastModifiedDate As Date, ByVal maxRecords As Integer)
            ' Convenience overload that starts GetTableMarkers with no user state.
            Me.GetTableMarkersAsync(tableName, lastModifiedDate, maxRecords, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTableMarkersAsync(ByVal tableName As String, ByVal lastModifiedDate As Date, ByVal maxRecords As Integer, ByVal userState As Object)
            If (Me.GetTableMarkersOperationCompleted Is Nothing) Then
                Me.GetTableMarkersOperationCompleted = AddressOf Me.OnGetTableMarkersOperationCompleted
            End If
            ' The three arguments follow the synchronous GetTableMarkers order: table name, date,
            ' then record cap.
            Me.InvokeAsync("GetTableMarkers", New Object() {tableName, lastModifiedDate, maxRecords}, Me.GetTableMarkersOperationCompleted, userState)
        End Sub
        
        Private Sub OnGetTableMarkersOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTableMarkersCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when GetTableMarkersCompleted has subscribers; the String result is
                ' carried in GetTableMarkersCompletedEventArgs.
                RaiseEvent GetTableMarkersCompleted(Me, New GetTableMarkersCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/RaiseServerDataChangeEventWith"& _ 
            "ClientID", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RaiseServerDataChangeEventWithClientID(ByVal clientID As System.Guid)
            ' No result is read back, but the call still blocks until the server replies, and
            ' faults still throw. The SOAP action in the attribute is joined from two constant
            ' strings with &, which forms one action string at compile time.
            Me.Invoke("RaiseServerDataChangeEventWithClientID", New Object() {clientID})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RaiseServerDataChangeEventWithClientIDAsync(ByVal clientID As System.Guid)
            ' Forwards to the two-argument overload with no user state.
            Me.RaiseServerDataChangeEventWithClientIDAsync(clientID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RaiseServerDataChangeEventWithClientIDAsync(ByVal clientID As System.Guid, ByVal userState As Object)
            If (Me.RaiseServerDataChangeEventWithClientIDOperationCompleted Is Nothing) Then
                Me.RaiseServerDataChangeEventWithClientIDOperationCompleted = AddressOf Me.OnRaiseServerDataChangeEventWithClientIDOperationCompleted
            End If
            ' Starts the same one-argument request as the synchronous
            ' RaiseServerDataChangeEventWithClientID and returns immediately.
            Me.InvokeAsync("RaiseServerDataChangeEventWithClientID", New Object() {clientID}, Me.RaiseServerDataChangeEventWithClientIDOperationCompleted, userState)
        End Sub
        
        Private Sub OnRaiseServerDataChangeEventWithClientIDOperationCompleted(ByVal arg As Object)
            If (Not (Me.RaiseServerDataChangeEventWithClientIDCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The operation has no return value, so plain AsyncCompletedEventArgs carries only
                ' Error, Cancelled and UserState, and invokeArgs.Results is not used.
                RaiseEvent RaiseServerDataChangeEventWithClientIDCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/RaiseServerDataChangeEvent", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub RaiseServerDataChangeEvent()
            ' New Object(-1) {} is an empty array: an upper bound of -1 gives zero elements, which
            ' suits an operation with no parameters.
            Me.Invoke("RaiseServerDataChangeEvent", New Object(-1) {})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RaiseServerDataChangeEventAsync()
            ' Forwards to the userState overload with Nothing.
            Me.RaiseServerDataChangeEventAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RaiseServerDataChangeEventAsync(ByVal userState As Object)
            If (Me.RaiseServerDataChangeEventOperationCompleted Is Nothing) Then
                Me.RaiseServerDataChangeEventOperationCompleted = AddressOf Me.OnRaiseServerDataChangeEventOperationCompleted
            End If
            ' The empty argument array matches the parameterless synchronous
            ' RaiseServerDataChangeEvent.
            Me.InvokeAsync("RaiseServerDataChangeEvent", New Object(-1) {}, Me.RaiseServerDataChangeEventOperationCompleted, userState)
        End Sub
        
        Private Sub OnRaiseServerDataChangeEventOperationCompleted(ByVal arg As Object)
            If (Not (Me.RaiseServerDataChangeEventCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with the other operations that return nothing, subscribers learn of success
                ' only from Error being Nothing and Cancelled being False.
                RaiseEvent RaiseServerDataChangeEventCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ServerDataChangedReleaseLock",  _
         RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub ServerDataChangedReleaseLock(ByVal clientID As System.Guid)
            ' A blocking call whose result is ignored; a failure reaches the caller only as a
            ' thrown exception.
            Me.Invoke("ServerDataChangedReleaseLock", New Object() {clientID})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerDataChangedReleaseLockAsync(ByVal clientID As System.Guid)
            ' Convenience overload with no user state.
            Me.ServerDataChangedReleaseLockAsync(clientID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerDataChangedReleaseLockAsync(ByVal clientID As System.Guid, ByVal userState As Object)
            If (Me.ServerDataChangedReleaseLockOperationCompleted Is Nothing) Then
                Me.ServerDataChangedReleaseLockOperationCompleted = AddressOf Me.OnServerDataChangedReleaseLockOperationCompleted
            End If
            ' clientID is a Guid value type, so it is always present in the request; an unset Guid
            ' sends Guid.Empty.
            Me.InvokeAsync("ServerDataChangedReleaseLock", New Object() {clientID}, Me.ServerDataChangedReleaseLockOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerDataChangedReleaseLockOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerDataChangedReleaseLockCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Builds AsyncCompletedEventArgs without results, because
                ' ServerDataChangedReleaseLock returns nothing.
                RaiseEvent ServerDataChangedReleaseLockCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ServerDataChanged", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerDataChanged(ByVal clientID As System.Guid) As Boolean
            ' The Boolean result comes back as the first element of the results array and is cast
            ' below.
            Dim results() As Object = Me.Invoke("ServerDataChanged", New Object() {clientID})
            ' If results(0) were Nothing, CType would yield False instead of throwing, so a
            ' missing value cannot be told apart from a real False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ServerDataChangedAsync(ByVal clientID As System.Guid)
            ' Forwards to the two-argument overload with no user state.
            Me.ServerDataChangedAsync(clientID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ServerDataChangedAsync(ByVal clientID As System.Guid, ByVal userState As Object)
            If (Me.ServerDataChangedOperationCompleted Is Nothing) Then
                Me.ServerDataChangedOperationCompleted = AddressOf Me.OnServerDataChangedOperationCompleted
            End If
            ' Same single Guid argument as the synchronous ServerDataChanged; the Boolean result
            ' arrives later through ServerDataChangedCompletedEventArgs.
            Me.InvokeAsync("ServerDataChanged", New Object() {clientID}, Me.ServerDataChangedOperationCompleted, userState)
        End Sub
        
        Private Sub OnServerDataChangedOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerDataChangedCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean stays boxed in the Results array until the typed event args unwrap
                ' it.
                RaiseEvent ServerDataChangedCompleted(Me, New ServerDataChangedCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SyncClientStillRegistered", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SyncClientStillRegistered(ByVal clientID As System.Guid) As Boolean
            ' Sends clientID and waits for the server's Boolean answer.
            Dim results() As Object = Me.Invoke("SyncClientStillRegistered", New Object() {clientID})
            ' As with ServerDataChanged, a Nothing element would convert to False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SyncClientStillRegisteredAsync(ByVal clientID As System.Guid)
            ' Convenience overload with no user state.
            Me.SyncClientStillRegisteredAsync(clientID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SyncClientStillRegisteredAsync(ByVal clientID As System.Guid, ByVal userState As Object)
            If (Me.SyncClientStillRegisteredOperationCompleted Is Nothing) Then
                Me.SyncClientStillRegisteredOperationCompleted = AddressOf Me.OnSyncClientStillRegisteredOperationCompleted
            End If
            ' The request matches the synchronous SyncClientStillRegistered, with the Guid as its
            ' only element.
            Me.InvokeAsync("SyncClientStillRegistered", New Object() {clientID}, Me.SyncClientStillRegisteredOperationCompleted, userState)
        End Sub
        
        Private Sub OnSyncClientStillRegisteredOperationCompleted(ByVal arg As Object)
            If (Not (Me.SyncClientStillRegisteredCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Raised only when SyncClientStillRegisteredCompleted has a subscriber; otherwise
                ' the Boolean answer is dropped.
                RaiseEvent SyncClientStillRegisteredCompleted(Me, New SyncClientStillRegisteredCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/TestConnection", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestConnection() As Boolean
            ' An unreachable server raises an exception here instead of returning False, so
            ' callers that treat this as a connectivity probe must catch exceptions as well as
            ' check the result.
            Dim results() As Object = Me.Invoke("TestConnection", New Object(-1) {})
            ' The result is whatever Boolean the server returned, converted from the boxed first
            ' element.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TestConnectionAsync()
            ' Forwards to the userState overload with Nothing.
            Me.TestConnectionAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TestConnectionAsync(ByVal userState As Object)
            If (Me.TestConnectionOperationCompleted Is Nothing) Then
                Me.TestConnectionOperationCompleted = AddressOf Me.OnTestConnectionOperationCompleted
            End If
            ' When started asynchronously, a connection failure appears as Error in the completion
            ' arguments rather than as a thrown exception.
            Me.InvokeAsync("TestConnection", New Object(-1) {}, Me.TestConnectionOperationCompleted, userState)
        End Sub
        
        Private Sub OnTestConnectionOperationCompleted(ByVal arg As Object)
            If (Not (Me.TestConnectionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' TestConnectionCompletedEventArgs wraps the Boolean; handlers should check Error
                ' before reading it.
                RaiseEvent TestConnectionCompleted(Me, New TestConnectionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/TestConnectionFull", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TestConnectionFull(ByVal key As String) As Boolean
            ' key is sent as an ordinary String element in the request body and is wrapped in a
            ' one-element argument array.
            Dim results() As Object = Me.Invoke("TestConnectionFull", New Object() {key})
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub TestConnectionFullAsync(ByVal key As String)
            ' Convenience overload with no user state.
            Me.TestConnectionFullAsync(key, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub TestConnectionFullAsync(ByVal key As String, ByVal userState As Object)
            If (Me.TestConnectionFullOperationCompleted Is Nothing) Then
                Me.TestConnectionFullOperationCompleted = AddressOf Me.OnTestConnectionFullOperationCompleted
            End If
            ' Carries the same single key argument as the synchronous TestConnectionFull.
            Me.InvokeAsync("TestConnectionFull", New Object() {key}, Me.TestConnectionFullOperationCompleted, userState)
        End Sub
        
        Private Sub OnTestConnectionFullOperationCompleted(ByVal arg As Object)
            If (Not (Me.TestConnectionFullCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Boolean result and any error both travel in
                ' TestConnectionFullCompletedEventArgs.
                RaiseEvent TestConnectionFullCompleted(Me, New TestConnectionFullCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PendingEventsToProcessCount", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PendingEventsToProcessCount() As Integer
            ' A parameterless request; the reply is a single Integer.
            Dim results() As Object = Me.Invoke("PendingEventsToProcessCount", New Object(-1) {})
            ' If results(0) were Nothing, CType to Integer would give 0, which is the same value
            ' as a genuine zero count.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PendingEventsToProcessCountAsync()
            ' Forwards to the userState overload with Nothing.
            Me.PendingEventsToProcessCountAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PendingEventsToProcessCountAsync(ByVal userState As Object)
            If (Me.PendingEventsToProcessCountOperationCompleted Is Nothing) Then
                Me.PendingEventsToProcessCountOperationCompleted = AddressOf Me.OnPendingEventsToProcessCountOperationCompleted
            End If
            ' Empty argument array, matching the parameterless synchronous
            ' PendingEventsToProcessCount.
            Me.InvokeAsync("PendingEventsToProcessCount", New Object(-1) {}, Me.PendingEventsToProcessCountOperationCompleted, userState)
        End Sub
        
        Private Sub OnPendingEventsToProcessCountOperationCompleted(ByVal arg As Object)
            If (Not (Me.PendingEventsToProcessCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer count stays boxed in Results until
                ' PendingEventsToProcessCountCompletedEventArgs unwraps it.
                RaiseEvent PendingEventsToProcessCountCompleted(Me, New PendingEventsToProcessCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PendingEventsToProcessTotals", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PendingEventsToProcessTotals() As String
            ' A parameterless request whose reply is a single String, returned without further
            ' parsing.
            Dim results() As Object = Me.Invoke("PendingEventsToProcessTotals", New Object(-1) {})
            ' CType yields Nothing if the response carried no string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PendingEventsToProcessTotalsAsync()
            ' Forwards to the userState overload with Nothing.
            Me.PendingEventsToProcessTotalsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PendingEventsToProcessTotalsAsync(ByVal userState As Object)
            If (Me.PendingEventsToProcessTotalsOperationCompleted Is Nothing) Then
                Me.PendingEventsToProcessTotalsOperationCompleted = AddressOf Me.OnPendingEventsToProcessTotalsOperationCompleted
            End If
            ' Empty argument array, matching the synchronous PendingEventsToProcessTotals.
            Me.InvokeAsync("PendingEventsToProcessTotals", New Object(-1) {}, Me.PendingEventsToProcessTotalsOperationCompleted, userState)
        End Sub
        
        Private Sub OnPendingEventsToProcessTotalsOperationCompleted(ByVal arg As Object)
            If (Not (Me.PendingEventsToProcessTotalsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The String result is delivered through
                ' PendingEventsToProcessTotalsCompletedEventArgs.
                RaiseEvent PendingEventsToProcessTotalsCompleted(Me, New PendingEventsToProcessTotalsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PendingEventsToProcess", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function PendingEventsToProcess() As System.Data.DataSet
            ' A parameterless request whose reply is a whole DataSet; the call blocks until the
            ' full response has been received and deserialized.
            Dim results() As Object = Me.Invoke("PendingEventsToProcess", New Object(-1) {})
            ' CType yields Nothing if no DataSet came back, so callers should check before reading
            ' tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub PendingEventsToProcessAsync()
            ' Forwards to the userState overload with Nothing.
            Me.PendingEventsToProcessAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub PendingEventsToProcessAsync(ByVal userState As Object)
            If (Me.PendingEventsToProcessOperationCompleted Is Nothing) Then
                Me.PendingEventsToProcessOperationCompleted = AddressOf Me.OnPendingEventsToProcessOperationCompleted
            End If
            ' Empty argument array, matching the synchronous PendingEventsToProcess.
            Me.InvokeAsync("PendingEventsToProcess", New Object(-1) {}, Me.PendingEventsToProcessOperationCompleted, userState)
        End Sub
        
        Private Sub OnPendingEventsToProcessOperationCompleted(ByVal arg As Object)
            If (Not (Me.PendingEventsToProcessCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The DataSet reaches handlers only through
                ' PendingEventsToProcessCompletedEventArgs, and only when the event has
                ' subscribers.
                RaiseEvent PendingEventsToProcessCompleted(Me, New PendingEventsToProcessCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
