' Exposes a set of remote SOAP operations as a client proxy built on SoapHttpClientProtocol,
' covering order lookups, driver and online-user listings, table history, login checks and user
' positions. Each operation has a blocking form and one or two asynchronous overloads. The
' blocking form packs its arguments into an Object array in declaration order, calls Invoke with
' the operation name, and casts element 0 of the reply array to the declared result type. The
' asynchronous forms create a completion delegate in a per-operation field on first use and pass
' it to InvokeAsync with the caller's userState. That delegate later converts the base class's
' InvokeCompletedEventArgs into the operation's own completed event, so results reach async
' callers only through events.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.DalraBexMS
    
    Partial Public Class CompanyAdminService
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Completion callback for the balance query. InvokeAsync hands it an Object that is really
        ''' an InvokeCompletedEventArgs, and it re-raises the outcome as
        ''' GetCustomerCurrentBalanceCompleted so subscribers see a typed result instead of the raw
        ''' array.
        ''' </summary>
        Private Sub OnGetCustomerCurrentBalanceOperationCompleted(ByVal arg As Object)
            ' GetCustomerCurrentBalanceCompletedEvent is the backing delegate VB generates for the
            ' event. Testing it first avoids building event arguments when nobody is subscribed;
            ' RaiseEvent alone would also do nothing in that case, but only after the allocation.
            If (Not (Me.GetCustomerCurrentBalanceCompletedEvent) Is Nothing) Then
                ' The base class passes this callback an InvokeCompletedEventArgs, which is why
                ' the narrowing CType is needed. Any other object would make the cast throw
                ' InvalidCastException on the thread running the completion.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error, Cancelled and UserState are forwarded unchanged. A handler must
                ' check Error and Cancelled before reading a result, and it can compare UserState
                ' with the value it gave the async call to tell overlapping requests apart.
                RaiseEvent GetCustomerCurrentBalanceCompleted(Me, New GetCustomerCurrentBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UnassignedOrderIDs", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UnassignedOrderIDs() As System.Guid()
            ' New Object(-1) {} has an upper bound of -1, so it is a zero-length array and the
            ' operation is sent with no arguments. The name string must match this method's own
            ' name, because Invoke reads the SOAP attribute and return type from the method with
            ' that name.
            Dim results() As Object = Me.Invoke("UnassignedOrderIDs", New Object(-1) {})
            ' Element 0 of the reply array is the return value; later elements would only hold
            ' ByRef values, and this operation has none. A SOAP fault is thrown by Invoke as an
            ' exception, so a failed call never reaches this cast.
            Return CType(results(0),System.Guid())
        End Function
        
        '''<remarks/>
        Public Overloads Sub UnassignedOrderIDsAsync()
            ' Forwards a Nothing userState. The completed event will then carry Nothing as
            ' UserState, so callers that start several of these at once get no per-call tag to
            ' match replies.
            Me.UnassignedOrderIDsAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UnassignedOrderIDsAsync(ByVal userState As Object)
            ' The delegate is built on the first async call and kept in the field. Later calls
            ' reuse the same callback instead of allocating one each time, and every call of this
            ' operation completes through OnUnassignedOrderIDsOperationCompleted.
            If (Me.UnassignedOrderIDsOperationCompleted Is Nothing) Then
                Me.UnassignedOrderIDsOperationCompleted = AddressOf Me.OnUnassignedOrderIDsOperationCompleted
            End If
            ' InvokeAsync returns at once. When the reply arrives, the call fails or it is
            ' cancelled, the stored delegate runs with an InvokeCompletedEventArgs that carries
            ' this same userState back.
            Me.InvokeAsync("UnassignedOrderIDs", New Object(-1) {}, Me.UnassignedOrderIDsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UnassignedOrderIDsCompleted. The typed args receive the whole Results array,
        ''' whose element 0 is the Guid array the blocking UnassignedOrderIDs would have returned.
        ''' </summary>
        Private Sub OnUnassignedOrderIDsOperationCompleted(ByVal arg As Object)
            If (Not (Me.UnassignedOrderIDsCompletedEvent) Is Nothing) Then
                ' The same cast as in every completion callback here; it only succeeds because
                ' InvokeAsync was given this method through the OperationCompleted field.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UnassignedOrderIDsCompleted(Me, New UnassignedOrderIDsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UnassignedOrderForDispatchin" &  _
            "gView", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UnassignedOrderForDispatchingView(ByVal orderID As System.Guid) As System.Data.DataSet
            ' The single Guid is boxed into a one-element array, with orderID at index 0. Invoke
            ' matches elements to the method's parameters by position, so adding a parameter means
            ' updating this array in the same order.
            Dim results() As Object = Me.Invoke("UnassignedOrderForDispatchingView", New Object() {orderID})
            ' If the reply element is Nothing, CType passes Nothing through. Callers should test
            ' the DataSet before reading its tables rather than assume one always arrives.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UnassignedOrderForDispatchingViewAsync(ByVal orderID As System.Guid)
            ' Supplies Nothing as userState and otherwise hands orderID on unchanged to the
            ' two-argument overload, which holds all the real work.
            Me.UnassignedOrderForDispatchingViewAsync(orderID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UnassignedOrderForDispatchingViewAsync(ByVal orderID As System.Guid, ByVal userState As Object)
            ' Lazily wires the completion delegate. Removing this check would pass Nothing to
            ' InvokeAsync, and no completion event would ever be raised.
            If (Me.UnassignedOrderForDispatchingViewOperationCompleted Is Nothing) Then
                Me.UnassignedOrderForDispatchingViewOperationCompleted = AddressOf Me.OnUnassignedOrderForDispatchingViewOperationCompleted
            End If
            ' The argument array here must list the same values in the same order as the blocking
            ' form, or the async and blocking calls would send different requests.
            Me.InvokeAsync("UnassignedOrderForDispatchingView", New Object() {orderID}, Me.UnassignedOrderForDispatchingViewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Converts the raw completion into UnassignedOrderForDispatchingViewCompleted, whose args
        ''' wrap a Results array with the DataSet at index 0.
        ''' </summary>
        Private Sub OnUnassignedOrderForDispatchingViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.UnassignedOrderForDispatchingViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UnassignedOrderForDispatchingViewCompleted(Me, New UnassignedOrderForDispatchingViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/LoadDriversListView", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LoadDriversListView() As System.Data.DataSet
            ' No arguments, so a zero-length array is sent. The same instance can serve repeated
            ' calls, since nothing in the request depends on earlier calls.
            Dim results() As Object = Me.Invoke("LoadDriversListView", New Object(-1) {})
            ' Returns whatever DataSet the service produced, or Nothing, without copying or
            ' checking its tables.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LoadDriversListViewAsync()
            ' Passes Nothing as userState. Use the other overload when several driver-list
            ' requests may be pending and their replies must be told apart.
            Me.LoadDriversListViewAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LoadDriversListViewAsync(ByVal userState As Object)
            ' The field stays set for the object's lifetime once assigned, so the AddressOf
            ' expression runs at most once per instance unless the field is cleared elsewhere.
            If (Me.LoadDriversListViewOperationCompleted Is Nothing) Then
                Me.LoadDriversListViewOperationCompleted = AddressOf Me.OnLoadDriversListViewOperationCompleted
            End If
            ' The callback reference and userState travel with the request; the base class uses
            ' userState to identify the call, for example when CancelAsync is given the same
            ' value.
            Me.InvokeAsync("LoadDriversListView", New Object(-1) {}, Me.LoadDriversListViewOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Turns the raw completion into LoadDriversListViewCompleted. Nothing is raised when no
        ''' handler is attached, so a caller must subscribe before starting the call.
        ''' </summary>
        Private Sub OnLoadDriversListViewOperationCompleted(ByVal arg As Object)
            If (Not (Me.LoadDriversListViewCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LoadDriversListViewCompleted(Me, New LoadDriversListViewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTableHistory", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTableHistory(ByVal table As String, ByVal id As System.Guid) As System.Data.DataSet
            ' Two elements: index 0 is the table name, index 1 the Guid. Because the array is
            ' Object-typed, swapping them would still compile, so the order must be kept by hand.
            Dim results() As Object = Me.Invoke("GetTableHistory", New Object() {table, id})
            ' The table string is sent as given; this method does no check on it, and an empty or
            ' unknown name is left for the service to handle.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTableHistoryAsync(ByVal table As String, ByVal id As System.Guid)
            ' Delegates to the three-argument overload with Nothing as userState.
            Me.GetTableHistoryAsync(table, id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTableHistoryAsync(ByVal table As String, ByVal id As System.Guid, ByVal userState As Object)
            ' Only the first call creates the callback. Calls after that share it, which is
            ' harmless because each completion carries its own userState.
            If (Me.GetTableHistoryOperationCompleted Is Nothing) Then
                Me.GetTableHistoryOperationCompleted = AddressOf Me.OnGetTableHistoryOperationCompleted
            End If
            ' Same argument order as GetTableHistory: table first, then id.
            Me.InvokeAsync("GetTableHistory", New Object() {table, id}, Me.GetTableHistoryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTableHistoryCompleted with the forwarded reply; an error on the call arrives
        ''' in Error instead of being thrown here.
        ''' </summary>
        Private Sub OnGetTableHistoryOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTableHistoryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTableHistoryCompleted(Me, New GetTableHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTableHistoryRowCount", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTableHistoryRowCount(ByVal table As String, ByVal id As System.Guid) As Integer
            ' Sends the same two arguments as GetTableHistory, so the two calls can pair a count
            ' with the matching rows for one table and id.
            Dim results() As Object = Me.Invoke("GetTableHistoryRowCount", New Object() {table, id})
            ' CType from Object to Integer converts at run time. With Option Strict Off, a Nothing
            ' element would become 0, which a caller could not tell apart from a real count of
            ' zero.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTableHistoryRowCountAsync(ByVal table As String, ByVal id As System.Guid)
            ' Supplies Nothing as userState for the count request.
            Me.GetTableHistoryRowCountAsync(table, id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTableHistoryRowCountAsync(ByVal table As String, ByVal id As System.Guid, ByVal userState As Object)
            ' The field is separate from the one for GetTableHistory, so each operation routes to
            ' its own completion method even when both are pending.
            If (Me.GetTableHistoryRowCountOperationCompleted Is Nothing) Then
                Me.GetTableHistoryRowCountOperationCompleted = AddressOf Me.OnGetTableHistoryRowCountOperationCompleted
            End If
            ' table and id are again placed at index 0 and 1.
            Me.InvokeAsync("GetTableHistoryRowCount", New Object() {table, id}, Me.GetTableHistoryRowCountOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTableHistoryRowCountCompleted; the count sits at Results index 0 inside the
        ''' args.
        ''' </summary>
        Private Sub OnGetTableHistoryRowCountOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTableHistoryRowCountCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTableHistoryRowCountCompleted(Me, New GetTableHistoryRowCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/OrderHistory", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function OrderHistory(ByVal orderID As System.Guid) As System.Data.DataSet
            ' orderID alone forms the one-element request array.
            Dim results() As Object = Me.Invoke("OrderHistory", New Object() {orderID})
            ' Passes the DataSet or Nothing straight to the caller.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub OrderHistoryAsync(ByVal orderID As System.Guid)
            ' Forwards with Nothing as userState.
            Me.OrderHistoryAsync(orderID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub OrderHistoryAsync(ByVal orderID As System.Guid, ByVal userState As Object)
            ' Wires the OrderHistory callback once per instance.
            If (Me.OrderHistoryOperationCompleted Is Nothing) Then
                Me.OrderHistoryOperationCompleted = AddressOf Me.OnOrderHistoryOperationCompleted
            End If
            ' The operation name string must stay identical to the blocking method's name for the
            ' request to be built from its attribute.
            Me.InvokeAsync("OrderHistory", New Object() {orderID}, Me.OrderHistoryOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises OrderHistoryCompleted with the forwarded Results, Error, Cancelled and UserState.
        ''' </summary>
        Private Sub OnOrderHistoryOperationCompleted(ByVal arg As Object)
            If (Not (Me.OrderHistoryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent OrderHistoryCompleted(Me, New OrderHistoryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetTableIDSubset", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetTableIDSubset(ByVal tableName As String, ByVal maxResultCount As Integer, ByVal minCreationDate As Date) As TableIDSubset
            ' Three elements in order: table name, maximum count and minimum creation date.
            ' Nothing here checks maxResultCount or minCreationDate; zero, a negative count or any
            ' Date value is sent as given.
            Dim results() As Object = Me.Invoke("GetTableIDSubset", New Object() {tableName, maxResultCount, minCreationDate})
            ' Casts element 0 to TableIDSubset. Another runtime type would raise
            ' InvalidCastException, while Nothing passes through unchanged.
            Return CType(results(0),TableIDSubset)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetTableIDSubsetAsync(ByVal tableName As String, ByVal maxResultCount As Integer, ByVal minCreationDate As Date)
            ' Adds Nothing as userState, keeping the three values in their original order.
            Me.GetTableIDSubsetAsync(tableName, maxResultCount, minCreationDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetTableIDSubsetAsync(ByVal tableName As String, ByVal maxResultCount As Integer, ByVal minCreationDate As Date, ByVal userState As Object)
            ' Creates the GetTableIDSubset completion delegate on first use.
            If (Me.GetTableIDSubsetOperationCompleted Is Nothing) Then
                Me.GetTableIDSubsetOperationCompleted = AddressOf Me.OnGetTableIDSubsetOperationCompleted
            End If
            ' Argument order matches the blocking form: tableName, maxResultCount,
            ' minCreationDate.
            Me.InvokeAsync("GetTableIDSubset", New Object() {tableName, maxResultCount, minCreationDate}, Me.GetTableIDSubsetOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetTableIDSubsetCompleted; the TableIDSubset reply sits in Results index 0.
        ''' </summary>
        Private Sub OnGetTableIDSubsetOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetTableIDSubsetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetTableIDSubsetCompleted(Me, New GetTableIDSubsetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ValidUser", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ValidUser(ByVal UserName As String, ByVal Password As String) As Boolean
            ' The user name and password are placed at index 0 and 1 in that order and sent as
            ' plain string parameters of the request.
            Dim results() As Object = Me.Invoke("ValidUser", New Object() {UserName, Password})
            ' Converts element 0 to Boolean; under Option Strict Off a Nothing element would read
            ' as False, the same as a rejected user.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub ValidUserAsync(ByVal UserName As String, ByVal Password As String)
            ' Forwards the two credentials with Nothing as userState.
            Me.ValidUserAsync(UserName, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub ValidUserAsync(ByVal UserName As String, ByVal Password As String, ByVal userState As Object)
            ' Creates the ValidUser callback once per instance.
            If (Me.ValidUserOperationCompleted Is Nothing) Then
                Me.ValidUserOperationCompleted = AddressOf Me.OnValidUserOperationCompleted
            End If
            ' Same two-element array as the blocking call.
            Me.InvokeAsync("ValidUser", New Object() {UserName, Password}, Me.ValidUserOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises ValidUserCompleted; the Boolean answer is inside the forwarded Results array.
        ''' </summary>
        Private Sub OnValidUserOperationCompleted(ByVal arg As Object)
            If (Not (Me.ValidUserCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ValidUserCompleted(Me, New ValidUserCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/LogIn", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogIn(ByVal UserName As String, ByVal Password As String, ByVal Permission As String) As String
            ' Three elements in order: UserName, Password, Permission.
            Dim results() As Object = Me.Invoke("LogIn", New Object() {UserName, Password, Permission})
            ' The string reply is returned as-is; Nothing passes through CType unchanged, so
            ' callers should test for it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub LogInAsync(ByVal UserName As String, ByVal Password As String, ByVal Permission As String)
            ' Adds Nothing as userState to the three login values.
            Me.LogInAsync(UserName, Password, Permission, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LogInAsync(ByVal UserName As String, ByVal Password As String, ByVal Permission As String, ByVal userState As Object)
            ' Creates the LogIn completion delegate on first use.
            If (Me.LogInOperationCompleted Is Nothing) Then
                Me.LogInOperationCompleted = AddressOf Me.OnLogInOperationCompleted
            End If
            ' Sends the three strings in the same order as LogIn.
            Me.InvokeAsync("LogIn", New Object() {UserName, Password, Permission}, Me.LogInOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises LogInCompleted with the string result at Results index 0.
        ''' </summary>
        Private Sub OnLogInOperationCompleted(ByVal arg As Object)
            If (Not (Me.LogInCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogInCompleted(Me, New LogInCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/LogInReturnToken", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LogInReturnToken(ByVal ClientID As System.Guid, ByVal CompanyID As String, ByVal ProgramType As Integer, ByVal UserName As String, ByVal Password As String) As String()
            ' Five elements, index 0 to 4: ClientID, CompanyID, ProgramType, UserName, Password.
            ' Adding or reordering a parameter requires the same change in the async overload
            ' below.
            Dim results() As Object = Me.Invoke("LogInReturnToken", New Object() {ClientID, CompanyID, ProgramType, UserName, Password})
            ' Element 0 is cast to a String array. The number and meaning of its entries come from
            ' the service; this method neither checks the length nor handles Nothing.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub LogInReturnTokenAsync(ByVal ClientID As System.Guid, ByVal CompanyID As String, ByVal ProgramType As Integer, ByVal UserName As String, ByVal Password As String)
            ' Forwards all five values plus Nothing as userState.
            Me.LogInReturnTokenAsync(ClientID, CompanyID, ProgramType, UserName, Password, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub LogInReturnTokenAsync(ByVal ClientID As System.Guid, ByVal CompanyID As String, ByVal ProgramType As Integer, ByVal UserName As String, ByVal Password As String, ByVal userState As Object)
            ' Creates the LogInReturnToken callback once per instance.
            If (Me.LogInReturnTokenOperationCompleted Is Nothing) Then
                Me.LogInReturnTokenOperationCompleted = AddressOf Me.OnLogInReturnTokenOperationCompleted
            End If
            ' The array order here must match the blocking LogInReturnToken exactly, index 0 to 4.
            Me.InvokeAsync("LogInReturnToken", New Object() {ClientID, CompanyID, ProgramType, UserName, Password}, Me.LogInReturnTokenOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises LogInReturnTokenCompleted with the string array inside Results.
        ''' </summary>
        Private Sub OnLogInReturnTokenOperationCompleted(ByVal arg As Object)
            If (Not (Me.LogInReturnTokenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LogInReturnTokenCompleted(Me, New LogInReturnTokenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UsersOnline", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UsersOnline() As System.Data.DataSet
            ' Sends no arguments; the reply depends only on the service's state at call time.
            Dim results() As Object = Me.Invoke("UsersOnline", New Object(-1) {})
            ' Returns the DataSet or Nothing unchanged.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UsersOnlineAsync()
            ' Forwards with Nothing as userState.
            Me.UsersOnlineAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UsersOnlineAsync(ByVal userState As Object)
            ' Creates the UsersOnline completion delegate on first use.
            If (Me.UsersOnlineOperationCompleted Is Nothing) Then
                Me.UsersOnlineOperationCompleted = AddressOf Me.OnUsersOnlineOperationCompleted
            End If
            ' Uses a zero-length argument array, the same as the blocking form.
            Me.InvokeAsync("UsersOnline", New Object(-1) {}, Me.UsersOnlineOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises UsersOnlineCompleted with the forwarded reply.
        ''' </summary>
        Private Sub OnUsersOnlineOperationCompleted(ByVal arg As Object)
            If (Not (Me.UsersOnlineCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UsersOnlineCompleted(Me, New UsersOnlineCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetUserTimeData", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserTimeData(ByVal ID As System.Guid, ByVal StartDate As Date, ByVal EndDate As Date) As System.Data.DataSet
            ' Three elements: ID, StartDate, EndDate. No check that StartDate precedes EndDate is
            ' made here; a reversed range is sent as given.
            Dim results() As Object = Me.Invoke("GetUserTimeData", New Object() {ID, StartDate, EndDate})
            ' Returns the DataSet or Nothing.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUserTimeDataAsync(ByVal ID As System.Guid, ByVal StartDate As Date, ByVal EndDate As Date)
            ' Adds Nothing as userState to the ID and date range.
            Me.GetUserTimeDataAsync(ID, StartDate, EndDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUserTimeDataAsync(ByVal ID As System.Guid, ByVal StartDate As Date, ByVal EndDate As Date, ByVal userState As Object)
            ' Creates the GetUserTimeData callback once per instance.
            If (Me.GetUserTimeDataOperationCompleted Is Nothing) Then
                Me.GetUserTimeDataOperationCompleted = AddressOf Me.OnGetUserTimeDataOperationCompleted
            End If
            ' Keeps the ID, StartDate, EndDate order of the blocking call.
            Me.InvokeAsync("GetUserTimeData", New Object() {ID, StartDate, EndDate}, Me.GetUserTimeDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUserTimeDataCompleted with the forwarded Results.
        ''' </summary>
        Private Sub OnGetUserTimeDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserTimeDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserTimeDataCompleted(Me, New GetUserTimeDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateUserSessions", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub UpdateUserSessions(ByVal SessionData As System.Data.DataSet)
            ' A Sub operation: the reply array from Invoke is discarded, but the call still blocks
            ' until the service answers and still throws on a SOAP fault.
            Me.Invoke("UpdateUserSessions", New Object() {SessionData})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateUserSessionsAsync(ByVal SessionData As System.Data.DataSet)
            ' Forwards the DataSet with Nothing as userState.
            Me.UpdateUserSessionsAsync(SessionData, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateUserSessionsAsync(ByVal SessionData As System.Data.DataSet, ByVal userState As Object)
            ' Creates the UpdateUserSessions completion delegate on first use.
            If (Me.UpdateUserSessionsOperationCompleted Is Nothing) Then
                Me.UpdateUserSessionsOperationCompleted = AddressOf Me.OnUpdateUserSessionsOperationCompleted
            End If
            ' Sends the DataSet as the only element of the argument array.
            Me.InvokeAsync("UpdateUserSessions", New Object() {SessionData}, Me.UpdateUserSessionsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' With no return value there are no Results to forward, so only the plain
        ''' AsyncCompletedEventArgs is raised, carrying Error, Cancelled and UserState.
        ''' </summary>
        Private Sub OnUpdateUserSessionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.UpdateUserSessionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UpdateUserSessionsCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetCurrentUserPosition", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetCurrentUserPosition(ByVal userID As System.Guid) As Position
            ' userID alone forms the request array.
            Dim results() As Object = Me.Invoke("GetCurrentUserPosition", New Object() {userID})
            ' Casts element 0 to Position; Nothing passes through, and any other type throws
            ' InvalidCastException.
            Return CType(results(0),Position)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetCurrentUserPositionAsync(ByVal userID As System.Guid)
            ' Forwards userID with Nothing as userState.
            Me.GetCurrentUserPositionAsync(userID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetCurrentUserPositionAsync(ByVal userID As System.Guid, ByVal userState As Object)
            ' Creates the GetCurrentUserPosition callback once per instance.
            If (Me.GetCurrentUserPositionOperationCompleted Is Nothing) Then
                Me.GetCurrentUserPositionOperationCompleted = AddressOf Me.OnGetCurrentUserPositionOperationCompleted
            End If
            ' Same one-element array as the blocking call.
            Me.InvokeAsync("GetCurrentUserPosition", New Object() {userID}, Me.GetCurrentUserPositionOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetCurrentUserPositionCompleted with the Position inside Results.
        ''' </summary>
        Private Sub OnGetCurrentUserPositionOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetCurrentUserPositionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetCurrentUserPositionCompleted(Me, New GetCurrentUserPositionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetUserPositions", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetUserPositions(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date) As Position()
            ' Three elements: userID, startDate, endDate. The range is sent without any ordering
            ' check.
            Dim results() As Object = Me.Invoke("GetUserPositions", New Object() {userID, startDate, endDate})
            ' Element 0 is cast to a Position array; an empty array and Nothing are both passed
            ' back unchanged.
            Return CType(results(0),Position())
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetUserPositionsAsync(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date)
            ' Forwards the user and range with Nothing as userState.
            Me.GetUserPositionsAsync(userID, startDate, endDate, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetUserPositionsAsync(ByVal userID As System.Guid, ByVal startDate As Date, ByVal endDate As Date, ByVal userState As Object)
            ' Creates the GetUserPositions completion delegate on first use.
            If (Me.GetUserPositionsOperationCompleted Is Nothing) Then
                Me.GetUserPositionsOperationCompleted = AddressOf Me.OnGetUserPositionsOperationCompleted
            End If
            ' Keeps the userID, startDate, endDate order of the blocking form.
            Me.InvokeAsync("GetUserPositions", New Object() {userID, startDate, endDate}, Me.GetUserPositionsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises GetUserPositionsCompleted with the Position array inside Results.
        ''' </summary>
        Private Sub OnGetUserPositionsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetUserPositionsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent GetUserPositionsCompleted(Me, New GetUserPositionsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateUserPosition", RequestNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace:="http://tempuri.org/Delivery_System/CompanyAdminService", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UpdateUserPosition(ByVal userID As System.Guid, ByVal latitude As Decimal, ByVal longitude As Decimal, ByVal timestamp As Date) As Boolean
            ' Four elements: userID, latitude, longitude, timestamp. The coordinates stay Decimal,
            ' so they are serialized as exact decimal text rather than binary floating-point
            ' values.
            Dim results() As Object = Me.Invoke("UpdateUserPosition", New Object() {userID, latitude, longitude, timestamp})
            ' Converts element 0 to Boolean; a Nothing element would read as False.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub UpdateUserPositionAsync(ByVal userID As System.Guid, ByVal latitude As Decimal, ByVal longitude As Decimal, ByVal timestamp As Date)
            ' Forwards all four values with Nothing as userState.
            Me.UpdateUserPositionAsync(userID, latitude, longitude, timestamp, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub UpdateUserPositionAsync(ByVal userID As System.Guid, ByVal latitude As Decimal, ByVal longitude As Decimal, ByVal timestamp As Date, ByVal userState As Object)
            ' Stores the callback on the first call, so every later UpdateUserPositionAsync call
            ' completes through the same OnUpdateUserPositionOperationCompleted method.
            If (Me.UpdateUserPositionOperationCompleted Is Nothing) Then
                Me.UpdateUserPositionOperationCompleted = AddressOf Me.OnUpdateUserPositionOperationCompleted
            End If
            ' Sends the four values in the same order as the blocking UpdateUserPosition.
            Me.InvokeAsync("UpdateUserPosition", New Object() {userID, latitude, longitude, timestamp}, Me.UpdateUserPositionOperationCompleted, userState)
        End Sub
        
    End Class
    
End Namespace
