' Declares a SOAP-over-HTTP client and the XML-serializable data types that its messages and
' related services use. Service sends each operation either synchronously through Invoke or
' through an Async form that queues InvokeAsync with a per-operation callback. That callback later
' unpacks InvokeCompletedEventArgs and raises the matching Completed event. The other classes are
' property bags over private fields, and XmlSerializer reads their attributes to choose XML
' namespaces, element or attribute placement, nil output and whether optional value members are
' written. Option Strict Off permits implicit narrowing conversions and late binding anywhere in
' the file.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService
    
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        ''' <summary>
        ''' Each OperationCompleted field stays Nothing until the first Async call of its operation,
        ''' which stores a delegate to the matching private callback. Every later call reuses that
        ''' delegate, so there is one delegate instance per operation for the lifetime of the
        ''' client.
        ''' </summary>
        Private AddressLoggedAsGeocodingFailureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddGeocodingFailureOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AddSystemDiagnosticsPackageOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountCenter_GetProfileDataOperationCompleted As System.Threading.SendOrPostCallback
        
        Private AccountCenter_SetProfileDataOperationCompleted As System.Threading.SendOrPostCallback
        
        ''' <summary>
        ''' These events are raised from the completion callbacks. InvokeAsync posts those callbacks
        ''' through the SynchronizationContext captured when the call was started, so a call started
        ''' on a UI thread has its handler run back on that thread.
        ''' </summary>
        Public Event AddressLoggedAsGeocodingFailureCompleted As AddressLoggedAsGeocodingFailureCompletedEventHandler
        
        Public Event AddGeocodingFailureCompleted As AddGeocodingFailureCompletedEventHandler
        
        Public Event AddSystemDiagnosticsPackageCompleted As AddSystemDiagnosticsPackageCompletedEventHandler
        
        Public Event AccountCenter_GetProfileDataCompleted As AccountCenter_GetProfileDataCompletedEventHandler
        
        Public Event AccountCenter_SetProfileDataCompleted As AccountCenter_SetProfileDataCompletedEventHandler
        
        ''' <summary>
        ''' The argument array is positional, so key and address must stay in the order the web
        ''' operation declares. userState is handed back in the completed event args, and
        ''' CancelAsync uses it to pick which pending call to cancel.
        ''' </summary>
        Public Overloads Sub AddressLoggedAsGeocodingFailureAsync(ByVal key As String, ByVal address As String, ByVal userState As Object)
            ' The delegate is created lazily, once, instead of in a constructor, so the field is
            ' Nothing before the first asynchronous call.
            If (Me.AddressLoggedAsGeocodingFailureOperationCompleted Is Nothing) Then
                Me.AddressLoggedAsGeocodingFailureOperationCompleted = AddressOf Me.OnAddressLoggedAsGeocodingFailureOperationCompleted
            End If
            ' The protocol finds the target by this method name among the methods of this class
            ' that carry a SOAP method attribute, and takes the SOAP action and namespaces from
            ' it. Renaming that method without changing this string breaks the call.
            Me.InvokeAsync("AddressLoggedAsGeocodingFailure", New Object() {key, address}, Me.AddressLoggedAsGeocodingFailureOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once for each finished call. When no handler is attached, the result and any error
        ''' of the call are dropped and nothing observes them.
        ''' </summary>
        Private Sub OnAddressLoggedAsGeocodingFailureOperationCompleted(ByVal arg As Object)
            ' AddressLoggedAsGeocodingFailureCompletedEvent is the hidden backing delegate that
            ' Visual Basic creates for the event. Testing it for Nothing skips building args when
            ' nobody listens.
            If (Not (Me.AddressLoggedAsGeocodingFailureCompletedEvent) Is Nothing) Then
                ' The callback's Object argument is cast back to InvokeCompletedEventArgs. A
                ' different argument type would throw InvalidCastException here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is passed on so the args type can expose the reply values. The
                ' operations with no return value below build plain AsyncCompletedEventArgs and
                ' pass no Results.
                RaiseEvent AddressLoggedAsGeocodingFailureCompleted(Me, New AddressLoggedAsGeocodingFailureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Literal use with Wrapped style makes the request body one element named after the
        ''' operation, with each parameter as a child element in the request namespace. The first
        ''' string is sent as the SOAP action header.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AddGeocodingFailure", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddGeocodingFailure(ByVal key As String, ByVal address As String, ByVal geocodingService As Integer)
            ' Blocks until the reply arrives. A SOAP fault surfaces as SoapException and an HTTP
            ' or network failure as WebException. The returned array is discarded because the
            ' operation returns nothing. geocodingService travels as its integer text.
            Me.Invoke("AddGeocodingFailure", New Object() {key, address, geocodingService})
        End Sub
        
        ''' <summary>
        ''' Convenience overload that passes Nothing as userState, so the completed args report
        ''' Nothing in UserState.
        ''' </summary>
        Public Overloads Sub AddGeocodingFailureAsync(ByVal key As String, ByVal address As String, ByVal geocodingService As Integer)
            Me.AddGeocodingFailureAsync(key, address, geocodingService, Nothing)
        End Sub
        
        ''' <summary>
        ''' Follows the same lazy-delegate-then-InvokeAsync sequence as the other Async methods. The
        ''' three values must keep the same order as in the synchronous AddGeocodingFailure.
        ''' </summary>
        Public Overloads Sub AddGeocodingFailureAsync(ByVal key As String, ByVal address As String, ByVal geocodingService As Integer, ByVal userState As Object)
            If (Me.AddGeocodingFailureOperationCompleted Is Nothing) Then
                Me.AddGeocodingFailureOperationCompleted = AddressOf Me.OnAddGeocodingFailureOperationCompleted
            End If
            ' The method name string must match the synchronous method above, which supplies the
            ' SOAP attribute for this asynchronous send.
            Me.InvokeAsync("AddGeocodingFailure", New Object() {key, address, geocodingService}, Me.AddGeocodingFailureOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises AddGeocodingFailureCompleted only when at least one handler is attached.
        ''' </summary>
        Private Sub OnAddGeocodingFailureOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddGeocodingFailureCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The operation has no return value, so only Error, Cancelled and UserState are
                ' reported. Handlers need to check Error before treating the call as successful.
                RaiseEvent AddGeocodingFailureCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' The byte array is marked base64Binary, so it travels as base64 text inside its element.
        ''' The array grows by about a third on the wire, for example 3 bytes becoming 4 characters.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AddSystemDiagnosticsPackage", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AddSystemDiagnosticsPackage(ByVal key As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal diagnosticsPackage() As Byte, ByVal companyID As String, ByVal userID As System.Guid)
            ' The Guid is written in its standard hyphenated text form. The four values must stay
            ' in the declared parameter order.
            Me.Invoke("AddSystemDiagnosticsPackage", New Object() {key, diagnosticsPackage, companyID, userID})
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState, which is then reported back unchanged in the completed
        ''' args.
        ''' </summary>
        Public Overloads Sub AddSystemDiagnosticsPackageAsync(ByVal key As String, ByVal diagnosticsPackage() As Byte, ByVal companyID As String, ByVal userID As System.Guid)
            Me.AddSystemDiagnosticsPackageAsync(key, diagnosticsPackage, companyID, userID, Nothing)
        End Sub
        
        ''' <summary>
        ''' A large diagnostics package is encoded to base64 on the worker path started here, not on
        ''' the caller's thread after this method returns.
        ''' </summary>
        Public Overloads Sub AddSystemDiagnosticsPackageAsync(ByVal key As String, ByVal diagnosticsPackage() As Byte, ByVal companyID As String, ByVal userID As System.Guid, ByVal userState As Object)
            If (Me.AddSystemDiagnosticsPackageOperationCompleted Is Nothing) Then
                Me.AddSystemDiagnosticsPackageOperationCompleted = AddressOf Me.OnAddSystemDiagnosticsPackageOperationCompleted
            End If
            ' The method name string must match AddSystemDiagnosticsPackage above, because its
            ' SOAP attribute supplies the action and namespaces for this asynchronous send.
            Me.InvokeAsync("AddSystemDiagnosticsPackage", New Object() {key, diagnosticsPackage, companyID, userID}, Me.AddSystemDiagnosticsPackageOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises AddSystemDiagnosticsPackageCompleted only when at least one handler is attached,
        ''' otherwise the outcome is dropped.
        ''' </summary>
        Private Sub OnAddSystemDiagnosticsPackageOperationCompleted(ByVal arg As Object)
            If (Not (Me.AddSystemDiagnosticsPackageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No return value, so the event carries only the error, the cancellation flag and
                ' the caller's userState.
                RaiseEvent AddSystemDiagnosticsPackageCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' This operation returns a DataTable. The DataTable writes its own XML form, with its
        ''' schema and rows, so the reply rebuilds columns and types on this side.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountCenter_GetProfileData", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function AccountCenter_GetProfileData(ByVal key As String, ByVal AccountID As String) As System.Data.DataTable
            ' With no ByRef parameters, Invoke returns a one-element array whose element 0 is the
            ' operation's return value.
            Dim results() As Object = Me.Invoke("AccountCenter_GetProfileData", New Object() {key, AccountID})
            ' A missing or nil reply value gives Nothing. A value of any other type makes CType
            ' throw InvalidCastException.
            Return CType(results(0),System.Data.DataTable)
        End Function
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub AccountCenter_GetProfileDataAsync(ByVal key As String, ByVal AccountID As String)
            Me.AccountCenter_GetProfileDataAsync(key, AccountID, Nothing)
        End Sub
        
        ''' <summary>
        ''' The key and AccountID order must match the synchronous method, since the array is
        ''' matched to the parameters by position.
        ''' </summary>
        Public Overloads Sub AccountCenter_GetProfileDataAsync(ByVal key As String, ByVal AccountID As String, ByVal userState As Object)
            If (Me.AccountCenter_GetProfileDataOperationCompleted Is Nothing) Then
                Me.AccountCenter_GetProfileDataOperationCompleted = AddressOf Me.OnAccountCenter_GetProfileDataOperationCompleted
            End If
            ' The method name string must match AccountCenter_GetProfileData, whose attribute
            ' supplies the SOAP action and the namespaces.
            Me.InvokeAsync("AccountCenter_GetProfileData", New Object() {key, AccountID}, Me.AccountCenter_GetProfileDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises AccountCenter_GetProfileDataCompleted only when at least one handler is attached.
        ''' </summary>
        Private Sub OnAccountCenter_GetProfileDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.AccountCenter_GetProfileDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results is forwarded so the args type can expose the returned table. Reading
                ' that result after a failed call is expected to throw rather than return data.
                RaiseEvent AccountCenter_GetProfileDataCompleted(Me, New AccountCenter_GetProfileDataCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Sends a whole DataTable. Its schema and rows are serialized into the request, so the
        ''' table's column names and types must be ones the service accepts.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountCenter_SetProfileData", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub AccountCenter_SetProfileData(ByVal key As String, ByVal AccountID As String, ByVal values As System.Data.DataTable)
            ' The returned array is discarded because the operation has no return value. Faults
            ' and transport errors surface as exceptions, as in the other synchronous calls.
            Me.Invoke("AccountCenter_SetProfileData", New Object() {key, AccountID, values})
        End Sub
        
        ''' <summary>
        ''' Passes Nothing as userState.
        ''' </summary>
        Public Overloads Sub AccountCenter_SetProfileDataAsync(ByVal key As String, ByVal AccountID As String, ByVal values As System.Data.DataTable)
            Me.AccountCenter_SetProfileDataAsync(key, AccountID, values, Nothing)
        End Sub
        
        ''' <summary>
        ''' Same lazy-delegate sequence as the other Async methods. values is serialized when the
        ''' request is written, so changes to the table after this call may or may not be sent.
        ''' </summary>
        Public Overloads Sub AccountCenter_SetProfileDataAsync(ByVal key As String, ByVal AccountID As String, ByVal values As System.Data.DataTable, ByVal userState As Object)
            If (Me.AccountCenter_SetProfileDataOperationCompleted Is Nothing) Then
                Me.AccountCenter_SetProfileDataOperationCompleted = AddressOf Me.OnAccountCenter_SetProfileDataOperationCompleted
            End If
            ' The method name string must match AccountCenter_SetProfileData above.
            Me.InvokeAsync("AccountCenter_SetProfileData", New Object() {key, AccountID, values}, Me.AccountCenter_SetProfileDataOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises AccountCenter_SetProfileDataCompleted only when at least one handler is attached.
        ''' </summary>
        Private Sub OnAccountCenter_SetProfileDataOperationCompleted(ByVal arg As Object)
            If (Not (Me.AccountCenter_SetProfileDataCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' No return value, so the event reports only Error, Cancelled and UserState.
                RaiseEvent AccountCenter_SetProfileDataCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        ''' <summary>
        ''' Shadows hides the base method that has the same signature and simply forwards to it.
        ''' Only a pending call started with an equal userState is cancelled, and its Completed
        ''' event then reports Cancelled as True.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub
        
        Private Function IsLocalFileSystemWebService(ByVal url As String) As Boolean
            ' Nothing, or the String.Empty instance itself, returns False before any Uri is built.
            If ((url Is Nothing)  _
                        OrElse (url Is String.Empty)) Then
                Return false
            End If
            ' The Uri constructor throws UriFormatException for relative or malformed text, and
            ' that exception propagates to the caller.
            Dim wsUri As System.Uri = New System.Uri(url)
            ' Both tests must hold. A port under 1024 fails even on localhost, and a non-localhost
            ' host fails on any port.
            If ((wsUri.Port >= 1024)  _
                        AndAlso (String.Compare(wsUri.Host, "localHost", System.StringComparison.OrdinalIgnoreCase) = 0)) Then
                Return true
            End If
            Return false
        End Function
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:api:PayPalAPI"),  _
     System.Serializable()>  _
    Partial Public Class SetExpressCheckoutResponseType
        Inherits AbstractResponseType
        
        ''' <summary>
        ''' Adds only a Token string to the shared response base. Because the base lists this class
        ''' in XmlInclude, it can be read where the base type is declared.
        ''' </summary>
        Private tokenField As String
        
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DoVoidResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DoExpressCheckoutPaymentResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TransactionSearchResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RefundTransactionResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetExpressCheckoutDetailsResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetBoardingDetailsResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DoReauthorizationResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BAUpdateResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(BillUserResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DoCaptureResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(EnterBoardingResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(AddressVerifyResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DoAuthorizationResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(DoDirectPaymentResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(GetTransactionDetailsResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(MassPayResponseType)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(SetExpressCheckoutResponseType))>  _
    Partial Public MustInherit Class AbstractResponseType
        
        ''' <summary>
        ''' MustInherit, so only the listed subclasses are ever created. Each XmlInclude tells
        ''' XmlSerializer about one derived type it may meet as xsi:type. A new subclass used
        ''' through this base must be added to that list, or the serializer throws
        ''' InvalidOperationException. The timestamp defaults to Date.MinValue and is written only
        ''' when its Specified flag is True.
        ''' </summary>
        Private timestampField As Date
        
        ''' <summary>
        ''' XmlSerializer pairs a Boolean named like the member plus Specified with that member. It
        ''' writes Timestamp only when this is True, and sets it to True when reading finds the
        ''' element.
        ''' </summary>
        Private timestampFieldSpecified As Boolean
        
        ''' <summary>
        ''' No Specified companion exists, so Ack is always written, even when it was never set and
        ''' holds the enum's default.
        ''' </summary>
        Private ackField As AckCodeType
        
        Private correlationIDField As String
        
        ''' <summary>
        ''' Stays Nothing when the reply contains no Errors elements, so callers need a Nothing
        ''' check before looping over it.
        ''' </summary>
        Private errorsField() As ErrorType
        
        Private versionField As String
        
        Private buildField As String
        
        ''' <summary>
        ''' Receives an element from the reply that no other member maps, so extra content is kept
        ''' rather than failing the read.
        ''' </summary>
        Private anyField As System.Xml.XmlElement
        
        Public Property Timestamp() As Date
            Get
                Return Me.timestampField
            End Get
            Set
                Me.timestampField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlIgnore keeps the flag itself out of the XML. The serializer still uses it by name to
        ''' decide whether Timestamp is present.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property TimestampSpecified() As Boolean
            Get
                Return Me.timestampFieldSpecified
            End Get
            Set
                Me.timestampFieldSpecified = value
            End Set
        End Property
        
        Public Property Ack() As AckCodeType
            Get
                Return Me.ackField
            End Get
            Set
                Me.ackField = value
            End Set
        End Property
        
        Public Property CorrelationID() As String
            Get
                Return Me.correlationIDField
            End Get
            Set
                Me.correlationIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Naming the array element Errors flattens it: each ErrorType is written as a repeated
        ''' Errors element directly under the response, with no wrapper element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("Errors")>  _
        Public Property Errors() As ErrorType()
            Get
                Return Me.errorsField
            End Get
            Set
                Me.errorsField = value
            End Set
        End Property
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property Build() As String
            Get
                Return Me.buildField
            End Get
            Set
                Me.buildField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Marks the catch-all slot that XmlSerializer fills with otherwise unmatched element
        ''' content.
        ''' </summary>
        <System.Xml.Serialization.XmlAnyElementAttribute()>  _
        Public Property Any() As System.Xml.XmlElement
            Get
                Return Me.anyField
            End Get
            Set
                Me.anyField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Partial Public Class ErrorType
        
        ''' <summary>
        ''' One error entry of a response. Its fields are plain messages, a code, a severity, and
        ''' optional parameters.
        ''' </summary>
        Private shortMessageField As String
        
        Private longMessageField As String
        
        Private errorCodeField As String
        
        ''' <summary>
        ''' Always written because it has no Specified flag.
        ''' </summary>
        Private severityCodeField As SeverityCodeType
        
        Private errorParametersField() As ErrorParameterType
        
        Public Property ShortMessage() As String
            Get
                Return Me.shortMessageField
            End Get
            Set
                Me.shortMessageField = value
            End Set
        End Property
        
        Public Property LongMessage() As String
            Get
                Return Me.longMessageField
            End Get
            Set
                Me.longMessageField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The token data type maps to xs:token, whose values are whitespace-collapsed strings.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="token")>  _
        Public Property ErrorCode() As String
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
            End Set
        End Property
        
        Public Property SeverityCode() As SeverityCodeType
            Get
                Return Me.severityCodeField
            End Get
            Set
                Me.severityCodeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Flattened like Errors: each parameter is a repeated ErrorParameters element, with no
        ''' wrapper element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("ErrorParameters")>  _
        Public Property ErrorParameters() As ErrorParameterType()
            Get
                Return Me.errorParametersField
            End Get
            Set
                Me.errorParametersField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Partial Public Class ErrorParameterType
        
        ''' <summary>
        ''' Value becomes a child element named Value, while ParamID becomes an XML attribute on the
        ''' same parameter element.
        ''' </summary>
        Private valueField As String
        
        Private paramIDField As String
        
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        ''' <summary>
        ''' XmlAttribute moves ParamID from a child element to an attribute. A Nothing value simply
        ''' omits the attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlAttributeAttribute()>  _
        Public Property ParamID() As String
            Get
                Return Me.paramIDField
            End Get
            Set
                Me.paramIDField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/OnTerraStopOpt"),  _
     System.Serializable()>  _
    Partial Public Class InRouteLocation
        
        ''' <summary>
        ''' Arrival, departure and name are kept as raw strings, and no parsing or time validation
        ''' happens in this class.
        ''' </summary>
        Private arriveTimeField As String
        
        Private departTimeField As String
        
        Private locationNameField As String
        
        ''' <summary>
        ''' IsNullable True makes a Nothing value produce an element marked xsi:nil instead of
        ''' omitting it. Reading that nil element gives Nothing back.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property ArriveTime() As String
            Get
                Return Me.arriveTimeField
            End Get
            Set
                Me.arriveTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property DepartTime() As String
            Get
                Return Me.departTimeField
            End Get
            Set
                Me.departTimeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property LocationName() As String
            Get
                Return Me.locationNameField
            End Get
            Set
                Me.locationNameField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/OnTerraStopOpt"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(RouteStopOptimized))>  _
    Partial Public Class ScheduledRoute
        
        ''' <summary>
        ''' Integer error code paired with a Specified flag, so a code of 0 is written only when
        ''' ErrorCodeSpecified is True. The XmlInclude on this class lets a RouteStopOptimized
        ''' appear wherever a ScheduledRoute is declared.
        ''' </summary>
        Private errorCodeField As Integer
        
        ''' <summary>
        ''' Must be set to True alongside ErrorCode for the code to be sent at all.
        ''' </summary>
        Private errorCodeFieldSpecified As Boolean
        
        ''' <summary>
        ''' Holds the route's in-route locations, which are written through the array attributes on
        ''' OutputLocations.
        ''' </summary>
        Private outputLocationsField() As InRouteLocation
        
        Private outputMessageField As String
        
        Public Property ErrorCode() As Integer
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ErrorCodeSpecified() As Boolean
            Get
                Return Me.errorCodeFieldSpecified
            End Get
            Set
                Me.errorCodeFieldSpecified = value
            End Set
        End Property
        
        ''' <summary>
        ''' The wrapper element is written as nil when the array is Nothing. IsNullable False on the
        ''' items means a Nothing entry inside the array is not written as a nil item.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(IsNullable:=true),  _
         System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=false)>  _
        Public Property OutputLocations() As InRouteLocation()
            Get
                Return Me.outputLocationsField
            End Get
            Set
                Me.outputLocationsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' A Nothing message is written as a nil element rather than left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(IsNullable:=true)>  _
        Public Property OutputMessage() As String
            Get
                Return Me.outputMessageField
            End Get
            Set
                Me.outputMessageField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class RouteStopOptimized
        Inherits ScheduledRoute
        
        ''' <summary>
        ''' Extends ScheduledRoute with two error strings under a different XML type namespace.
        ''' These strings are separate from the inherited ErrorCode and OutputMessage and are not
        ''' kept consistent with them here.
        ''' </summary>
        Private generalErrorMessageField As String
        
        Private generalErrorDetailField As String
        
        Public Property GeneralErrorMessage() As String
            Get
                Return Me.generalErrorMessageField
            End Get
            Set
                Me.generalErrorMessageField = value
            End Set
        End Property
        
        Public Property GeneralErrorDetail() As String
            Get
                Return Me.generalErrorDetailField
            End Get
            Set
                Me.generalErrorDetailField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class RouteStop
        
        ''' <summary>
        ''' Latitude, longitude, time windows and date are all strings, so any numeric or date
        ''' conversion is left to the code that fills or reads a RouteStop.
        ''' </summary>
        Private stopIDField As String
        
        Private locationNameField As String
        
        Private latitudeField As String
        
        Private longitudeField As String
        
        Private timeWindowFromField As String
        
        Private timeWindowToField As String
        
        Private stopDateField As String
        
        ''' <summary>
        ''' Integer with no Specified flag, so it is always written, as 0 when never set.
        ''' </summary>
        Private stopDurationField As Integer
        
        ''' <summary>
        ''' Enum with no Specified flag, so it is always written, using the enum's default value
        ''' when never assigned.
        ''' </summary>
        Private locationTypeField As RouteStopLocationType
        
        Private locationIDField As String
        
        Private orderIDField As String
        
        ''' <summary>
        ''' Always written, as False when never set, so a receiver cannot tell "not a duplicate"
        ''' from "not provided".
        ''' </summary>
        Private isDuplicateField As Boolean
        
        ''' <summary>
        ''' The three Optimized fields are plain strings filled from replies. Nothing here computes
        ''' or checks them against the time window.
        ''' </summary>
        Private optimizedArrivalTimeField As String
        
        Private optimizedDepartureTimeField As String
        
        Private optimizedDistanceFromLastField As String
        
        Public Property StopID() As String
            Get
                Return Me.stopIDField
            End Get
            Set
                Me.stopIDField = value
            End Set
        End Property
        
        Public Property LocationName() As String
            Get
                Return Me.locationNameField
            End Get
            Set
                Me.locationNameField = value
            End Set
        End Property
        
        Public Property Latitude() As String
            Get
                Return Me.latitudeField
            End Get
            Set
                Me.latitudeField = value
            End Set
        End Property
        
        Public Property Longitude() As String
            Get
                Return Me.longitudeField
            End Get
            Set
                Me.longitudeField = value
            End Set
        End Property
        
        Public Property TimeWindowFrom() As String
            Get
                Return Me.timeWindowFromField
            End Get
            Set
                Me.timeWindowFromField = value
            End Set
        End Property
        
        Public Property TimeWindowTo() As String
            Get
                Return Me.timeWindowToField
            End Get
            Set
                Me.timeWindowToField = value
            End Set
        End Property
        
        Public Property StopDate() As String
            Get
                Return Me.stopDateField
            End Get
            Set
                Me.stopDateField = value
            End Set
        End Property
        
        Public Property StopDuration() As Integer
            Get
                Return Me.stopDurationField
            End Get
            Set
                Me.stopDurationField = value
            End Set
        End Property
        
        Public Property LocationType() As RouteStopLocationType
            Get
                Return Me.locationTypeField
            End Get
            Set
                Me.locationTypeField = value
            End Set
        End Property
        
        Public Property LocationID() As String
            Get
                Return Me.locationIDField
            End Get
            Set
                Me.locationIDField = value
            End Set
        End Property
        
        Public Property OrderID() As String
            Get
                Return Me.orderIDField
            End Get
            Set
                Me.orderIDField = value
            End Set
        End Property
        
        Public Property IsDuplicate() As Boolean
            Get
                Return Me.isDuplicateField
            End Get
            Set
                Me.isDuplicateField = value
            End Set
        End Property
        
        Public Property OptimizedArrivalTime() As String
            Get
                Return Me.optimizedArrivalTimeField
            End Get
            Set
                Me.optimizedArrivalTimeField = value
            End Set
        End Property
        
        Public Property OptimizedDepartureTime() As String
            Get
                Return Me.optimizedDepartureTimeField
            End Get
            Set
                Me.optimizedDepartureTimeField = value
            End Set
        End Property
        
        Public Property OptimizedDistanceFromLast() As String
            Get
                Return Me.optimizedDistanceFromLastField
            End Get
            Set
                Me.optimizedDistanceFromLastField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class RouteItinerary
        
        ''' <summary>
        ''' Distance is a Double and the two times are Long values. None of them has a Specified
        ''' flag, so all three are always written, with zeros when unset.
        ''' </summary>
        Private distanceField As Double
        
        Private drivingTimeField As Long
        
        Private tripTimeField As Long
        
        Public Property Distance() As Double
            Get
                Return Me.distanceField
            End Get
            Set
                Me.distanceField = value
            End Set
        End Property
        
        Public Property DrivingTime() As Long
            Get
                Return Me.drivingTimeField
            End Get
            Set
                Me.drivingTimeField = value
            End Set
        End Property
        
        Public Property TripTime() As Long
            Get
                Return Me.tripTimeField
            End Get
            Set
                Me.tripTimeField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class Route
        
        ''' <summary>
        ''' The single member of Route. A Nothing itinerary leaves the element out.
        ''' </summary>
        Private itineraryField As RouteItinerary
        
        Public Property Itinerary() As RouteItinerary
            Get
                Return Me.itineraryField
            End Get
            Set
                Me.itineraryField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class LatLong
        
        ''' <summary>
        ''' Coordinates here are Doubles, unlike the string coordinates of RouteStop. XmlSerializer
        ''' writes Doubles in culture-invariant form, so converting RouteStop strings with a
        ''' culture-dependent parse could disagree with these values.
        ''' </summary>
        Private latitudeField As Double
        
        Private longitudeField As Double
        
        Public Property Latitude() As Double
            Get
                Return Me.latitudeField
            End Get
            Set
                Me.latitudeField = value
            End Set
        End Property
        
        Public Property Longitude() As Double
            Get
                Return Me.longitudeField
            End Get
            Set
                Me.longitudeField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class Location
        
        ''' <summary>
        ''' Pairs a data source name with an optional LatLong. Either member may be Nothing and is
        ''' then omitted.
        ''' </summary>
        Private dataSourceNameField As String
        
        Private latLongField As LatLong
        
        Public Property DataSourceName() As String
            Get
                Return Me.dataSourceNameField
            End Get
            Set
                Me.dataSourceNameField = value
            End Set
        End Property
        
        Public Property LatLong() As LatLong
            Get
                Return Me.latLongField
            End Get
            Set
                Me.latLongField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class FindResult
        
        ''' <summary>
        ''' Both Location references may be Nothing. Score is a Double that is always written, as 0
        ''' when unset.
        ''' </summary>
        Private bestViewableLocationField As Location
        
        Private foundLocationField As Location
        
        Private scoreField As Double
        
        Public Property BestViewableLocation() As Location
            Get
                Return Me.bestViewableLocationField
            End Get
            Set
                Me.bestViewableLocationField = value
            End Set
        End Property
        
        Public Property FoundLocation() As Location
            Get
                Return Me.foundLocationField
            End Get
            Set
                Me.foundLocationField = value
            End Set
        End Property
        
        Public Property Score() As Double
            Get
                Return Me.scoreField
            End Get
            Set
                Me.scoreField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://dratelor.com/dalrabex/webservices/"),  _
     System.Serializable()>  _
    Partial Public Class FindResults
        
        ''' <summary>
        ''' NumberFound and Results are set independently, and nothing here keeps NumberFound equal
        ''' to the array length. Without array attributes, Results is written as a Results wrapper
        ''' element holding one FindResult element per entry.
        ''' </summary>
        Private numberFoundField As Integer
        
        Private resultsField() As FindResult
        
        Public Property NumberFound() As Integer
            Get
                Return Me.numberFoundField
            End Get
            Set
                Me.numberFoundField = value
            End Set
        End Property
        
        Public Property Results() As FindResult()
            Get
                Return Me.resultsField
            End Get
            Set
                Me.resultsField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Partial Public Class DoExpressCheckoutPaymentResponseDetailsType
        
        ''' <summary>
        ''' Holds the returned Token and a nested PaymentInfoType. A Nothing PaymentInfo is omitted
        ''' from the XML.
        ''' </summary>
        Private tokenField As String
        
        Private paymentInfoField As PaymentInfoType
        
        Public Property Token() As String
            Get
                Return Me.tokenField
            End Get
            Set
                Me.tokenField = value
            End Set
        End Property
        
        Public Property PaymentInfo() As PaymentInfoType
            Get
                Return Me.paymentInfoField
            End Get
            Set
                Me.paymentInfoField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.8.9032.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="urn:ebay:apis:eBLBaseComponents"),  _
     System.Serializable()>  _
    Partial Public Class PaymentInfoType
        
        ''' <summary>
        ''' Three enum members have Specified flags (PaymentType, PendingReason, ReasonCode) and are
        ''' written only when their flag is True. TransactionType, PaymentStatus and PaymentDate
        ''' have no such flag and are always written.
        ''' </summary>
        Private transactionIDField As String
        
        Private parentTransactionIDField As String
        
        Private receiptIDField As String
        
        Private transactionTypeField As PaymentTransactionCodeType
        
        Private paymentTypeField As PaymentCodeType
        
        ''' <summary>
        ''' Must be True for PaymentType to be written. Reading a reply sets it to True when the
        ''' element is present.
        ''' </summary>
        Private paymentTypeFieldSpecified As Boolean
        
        ''' <summary>
        ''' No Specified flag, so it is always written, as Date.MinValue if never assigned.
        ''' </summary>
        Private paymentDateField As Date
        
        ''' <summary>
        ''' The four amounts are references to BasicAmountType, and any left as Nothing is omitted.
        ''' </summary>
        Private grossAmountField As BasicAmountType
        
        Private feeAmountField As BasicAmountType
        
        Private settleAmountField As BasicAmountType
        
        Private taxAmountField As BasicAmountType
        
        ''' <summary>
        ''' Kept as a string, so no numeric rounding or culture conversion happens during
        ''' serialization.
        ''' </summary>
        Private exchangeRateField As String
        
        Private paymentStatusField As PaymentStatusCodeType
        
        Private pendingReasonField As PendingStatusCodeType
        
        ''' <summary>
        ''' Controls whether PendingReason is written. A False flag leaves out even a meaningful
        ''' enum value.
        ''' </summary>
        Private pendingReasonFieldSpecified As Boolean
        
        Private reasonCodeField As ReversalReasonCodeType
        
        ''' <summary>
        ''' Controls whether ReasonCode is written, using the same Specified pairing as the other
        ''' optional enums.
        ''' </summary>
        Private reasonCodeFieldSpecified As Boolean
        
        Public Property TransactionID() As String
            Get
                Return Me.transactionIDField
            End Get
            Set
                Me.transactionIDField = value
            End Set
        End Property
        
        Public Property ParentTransactionID() As String
            Get
                Return Me.parentTransactionIDField
            End Get
            Set
                Me.parentTransactionIDField = value
            End Set
        End Property
        
        Public Property ReceiptID() As String
            Get
                Return Me.receiptIDField
            End Get
            Set
                Me.receiptIDField = value
            End Set
        End Property
        
        Public Property TransactionType() As PaymentTransactionCodeType
            Get
                Return Me.transactionTypeField
            End Get
            Set
                Me.transactionTypeField = value
            End Set
        End Property
        
        Public Property PaymentType() As PaymentCodeType
            Get
                Return Me.paymentTypeField
            End Get
            Set
                Me.paymentTypeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PaymentTypeSpecified() As Boolean
            Get
                Return Me.paymentTypeFieldSpecified
            End Get
            Set
                Me.paymentTypeFieldSpecified = value
            End Set
        End Property
        
        Public Property PaymentDate() As Date
            Get
                Return Me.paymentDateField
            End Get
            Set
                Me.paymentDateField = value
            End Set
        End Property
        
        Public Property GrossAmount() As BasicAmountType
            Get
                Return Me.grossAmountField
            End Get
            Set
                Me.grossAmountField = value
            End Set
        End Property
        
        Public Property FeeAmount() As BasicAmountType
            Get
                Return Me.feeAmountField
            End Get
            Set
                Me.feeAmountField = value
            End Set
        End Property
        
        Public Property SettleAmount() As BasicAmountType
            Get
                Return Me.settleAmountField
            End Get
            Set
                Me.settleAmountField = value
            End Set
        End Property
        
        Public Property TaxAmount() As BasicAmountType
            Get
                Return Me.taxAmountField
            End Get
            Set
                Me.taxAmountField = value
            End Set
        End Property
        
        Public Property ExchangeRate() As String
            Get
                Return Me.exchangeRateField
            End Get
            Set
                Me.exchangeRateField = value
            End Set
        End Property
        
        Public Property PaymentStatus() As PaymentStatusCodeType
            Get
                Return Me.paymentStatusField
            End Get
            Set
                Me.paymentStatusField = value
            End Set
        End Property
        
        Public Property PendingReason() As PendingStatusCodeType
            Get
                Return Me.pendingReasonField
            End Get
            Set
                Me.pendingReasonField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property PendingReasonSpecified() As Boolean
            Get
                Return Me.pendingReasonFieldSpecified
            End Get
            Set
                Me.pendingReasonFieldSpecified = value
            End Set
        End Property
        
        Public Property ReasonCode() As ReversalReasonCodeType
            Get
                Return Me.reasonCodeField
            End Get
            Set
                Me.reasonCodeField = value
            End Set
        End Property
        
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property ReasonCodeSpecified() As Boolean
            Get
                Return Me.reasonCodeFieldSpecified
            End Get
            Set
                Me.reasonCodeFieldSpecified = value
            End Set
        End Property
    End Class
    
End Namespace
