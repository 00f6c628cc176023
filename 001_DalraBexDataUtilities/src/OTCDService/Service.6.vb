' Client proxy methods that call the operations of a SOAP web service over HTTP: route distance
' calculations, fax sending and fax page balances, route-optimisation credits, sample
' price-modifier and workflow downloads, and activity logging. Each operation follows the same
' pattern: a blocking method packs its arguments into an object array in declared order, calls
' Invoke with the operation name, and casts the first result element to its return type. The async
' overloads pass that same operation name to InvokeAsync, which takes the SOAP attributes and
' parameter metadata from the blocking method, so the blocking method must keep its name and
' signature. Each operation's completion delegate is created on its first async use and reused by
' later calls on the same instance. When a request finishes, the delegate wraps the
' InvokeCompletedEventArgs in an event argument and raises the matching Completed event, or drops
' the outcome if no handler is attached.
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
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CalculateRoute", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalculateRoute(ByVal latLong1 As String, ByVal latLong2 As String, ByVal segmentPreference As SegmentPreference, ByVal region As String) As Route
            ' Invoke looks up the CalculateRoute method by name, writes each array element as a
            ' child of the wrapped request element by position, and blocks until the response
            ' arrives; a SOAP fault or transport failure surfaces here as an exception rather than
            ' as a return value.
            Dim results() As Object = Me.Invoke("CalculateRoute", New Object() {latLong1, latLong2, segmentPreference, region})
            ' The response is deserialized against this method's declared return type, so
            ' results(0) already holds a Route and the cast only converts the reference.
            Return CType(results(0),Route)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalculateRouteAsync(ByVal latLong1 As String, ByVal latLong2 As String, ByVal segmentPreference As SegmentPreference, ByVal region As String)
            ' Forwards with userState Nothing, so handlers of overlapping calls cannot tell which
            ' request a completion belongs to.
            Me.CalculateRouteAsync(latLong1, latLong2, segmentPreference, region, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalculateRouteAsync(ByVal latLong1 As String, ByVal latLong2 As String, ByVal segmentPreference As SegmentPreference, ByVal region As String, ByVal userState As Object)
            ' The delegate field is filled only on the first async call on this instance, so every
            ' later CalculateRoute async call ends in the same handler.
            If (Me.CalculateRouteOperationCompleted Is Nothing) Then
                Me.CalculateRouteOperationCompleted = AddressOf Me.OnCalculateRouteOperationCompleted
            End If
            ' Passing "CalculateRoute" makes InvokeAsync reuse the attributes of the synchronous
            ' method, which is why this overload carries none. It returns at once; the outcome
            ' arrives only through the callback.
            Me.InvokeAsync("CalculateRoute", New Object() {latLong1, latLong2, segmentPreference, region}, Me.CalculateRouteOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' InvokeAsync posts this callback through the synchronization context captured when the
        ''' call began, so in a UI application the Completed handlers run on the thread that started
        ''' the call.
        ''' </summary>
        Private Sub OnCalculateRouteOperationCompleted(ByVal arg As Object)
            ' CalculateRouteCompletedEvent is the implicit backing delegate of the
            ' CalculateRouteCompleted event; with no handler attached it is Nothing, and the
            ' result or error is discarded without notice.
            If (Not (Me.CalculateRouteCompletedEvent) Is Nothing) Then
                ' SendOrPostCallback types the argument as Object; the protocol passes an
                ' InvokeCompletedEventArgs, so the cast recovers Results, Error, Cancelled and
                ' UserState.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Copying the raw object array into the operation-specific arguments lets handlers
                ' read a typed result instead of indexing and casting themselves.
                RaiseEvent CalculateRouteCompleted(Me, New CalculateRouteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CalculateRouteWithBing", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalculateRouteWithBing(ByVal latLong1 As String, ByVal latLong2 As String, ByVal region As String, ByVal distanceUnit As String) As Double
            ' Here region comes before distanceUnit, whereas CalculateRoute places
            ' segmentPreference before region; because the array maps by position, reordering it
            ' would send values under the wrong element names.
            Dim results() As Object = Me.Invoke("CalculateRouteWithBing", New Object() {latLong1, latLong2, region, distanceUnit})
            ' Only one number comes back, unlike CalculateRoute, which returns a whole Route
            ' object; CType unboxes the deserialized Double.
            Return CType(results(0),Double)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalculateRouteWithBingAsync(ByVal latLong1 As String, ByVal latLong2 As String, ByVal region As String, ByVal distanceUnit As String)
            ' A Nothing userState leaves the completion event without a token to match it to its
            ' request.
            Me.CalculateRouteWithBingAsync(latLong1, latLong2, region, distanceUnit, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalculateRouteWithBingAsync(ByVal latLong1 As String, ByVal latLong2 As String, ByVal region As String, ByVal distanceUnit As String, ByVal userState As Object)
            ' Created on first use and then shared by every CalculateRouteWithBing async call on
            ' this instance.
            If (Me.CalculateRouteWithBingOperationCompleted Is Nothing) Then
                Me.CalculateRouteWithBingOperationCompleted = AddressOf Me.OnCalculateRouteWithBingOperationCompleted
            End If
            ' The operation name string must match the synchronous method exactly, or InvokeAsync
            ' cannot find the metadata needed to build the request.
            Me.InvokeAsync("CalculateRouteWithBing", New Object() {latLong1, latLong2, region, distanceUnit}, Me.CalculateRouteWithBingOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Posted by InvokeAsync once the CalculateRouteWithBing request completes, fails or is
        ''' cancelled.
        ''' </summary>
        Private Sub OnCalculateRouteWithBingOperationCompleted(ByVal arg As Object)
            ' Nothing when no handler is attached to CalculateRouteWithBingCompleted, in which
            ' case the distance or error is dropped.
            If (Not (Me.CalculateRouteWithBingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error and Cancelled travel with the result, so handlers must check them before
                ' reading the distance.
                RaiseEvent CalculateRouteWithBingCompleted(Me, New CalculateRouteWithBingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CalculateRouteWithGoogle", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalculateRouteWithGoogle(ByVal latLong1 As String, ByVal latLong2 As String, ByVal region As String) As Double
            ' Three arguments only: this operation takes no segment preference and no distance
            ' unit, so their order must match the three parameters above.
            Dim results() As Object = Me.Invoke("CalculateRouteWithGoogle", New Object() {latLong1, latLong2, region})
            ' The Double is read from results(0), the single return value of the wrapped response.
            Return CType(results(0),Double)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalculateRouteWithGoogleAsync(ByVal latLong1 As String, ByVal latLong2 As String, ByVal region As String)
            ' Delegates to the four-argument overload with no user state.
            Me.CalculateRouteWithGoogleAsync(latLong1, latLong2, region, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalculateRouteWithGoogleAsync(ByVal latLong1 As String, ByVal latLong2 As String, ByVal region As String, ByVal userState As Object)
            ' Shared completion delegate for all CalculateRouteWithGoogle async calls on this
            ' proxy instance.
            If (Me.CalculateRouteWithGoogleOperationCompleted Is Nothing) Then
                Me.CalculateRouteWithGoogleOperationCompleted = AddressOf Me.OnCalculateRouteWithGoogleOperationCompleted
            End If
            ' Uses the synchronous CalculateRouteWithGoogle method's attributes through the
            ' operation name.
            Me.InvokeAsync("CalculateRouteWithGoogle", New Object() {latLong1, latLong2, region}, Me.CalculateRouteWithGoogleOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs on the captured synchronization context once the CalculateRouteWithGoogle request
        ''' ends.
        ''' </summary>
        Private Sub OnCalculateRouteWithGoogleOperationCompleted(ByVal arg As Object)
            ' Without a subscriber to CalculateRouteWithGoogleCompleted the outcome is not
            ' reported anywhere.
            If (Not (Me.CalculateRouteWithGoogleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The typed event argument carries the distance along with any error, cancellation
                ' flag and user state.
                RaiseEvent CalculateRouteWithGoogleCompleted(Me, New CalculateRouteWithGoogleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CalculatePostalCodeRouteDistance", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CalculatePostalCodeRouteDistance(ByVal postalCode1 As String, ByVal postalCode2 As String, ByVal segmentPreference As SegmentPreference, ByVal region As String) As Double
            ' The SegmentPreference enum value is serialized by XmlSerializer as its XML enum
            ' name, not its numeric value; postal codes travel as plain strings with no
            ' client-side validation.
            Dim results() As Object = Me.Invoke("CalculatePostalCodeRouteDistance", New Object() {postalCode1, postalCode2, segmentPreference, region})
            ' Returns the distance as a Double taken from the first response element.
            Return CType(results(0),Double)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CalculatePostalCodeRouteDistanceAsync(ByVal postalCode1 As String, ByVal postalCode2 As String, ByVal segmentPreference As SegmentPreference, ByVal region As String)
            ' Calls the five-argument overload with a Nothing user state.
            Me.CalculatePostalCodeRouteDistanceAsync(postalCode1, postalCode2, segmentPreference, region, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CalculatePostalCodeRouteDistanceAsync(ByVal postalCode1 As String, ByVal postalCode2 As String, ByVal segmentPreference As SegmentPreference, ByVal region As String, ByVal userState As Object)
            ' Lazily created once per instance and reused for later
            ' CalculatePostalCodeRouteDistance async calls.
            If (Me.CalculatePostalCodeRouteDistanceOperationCompleted Is Nothing) Then
                Me.CalculatePostalCodeRouteDistanceOperationCompleted = AddressOf Me.OnCalculatePostalCodeRouteDistanceOperationCompleted
            End If
            ' Argument order here must match the synchronous method's parameters: postal codes,
            ' then preference, then region.
            Me.InvokeAsync("CalculatePostalCodeRouteDistance", New Object() {postalCode1, postalCode2, segmentPreference, region}, Me.CalculatePostalCodeRouteDistanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for CalculatePostalCodeRouteDistance, marshalled to the starting
        ''' thread's context.
        ''' </summary>
        Private Sub OnCalculatePostalCodeRouteDistanceOperationCompleted(ByVal arg As Object)
            ' No handler on CalculatePostalCodeRouteDistanceCompleted means the result is dropped
            ' silently.
            If (Not (Me.CalculatePostalCodeRouteDistanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps the raw results so handlers get a typed distance.
                RaiseEvent CalculatePostalCodeRouteDistanceCompleted(Me, New CalculatePostalCodeRouteDistanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SendFax", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SendFax(ByVal accountID As System.Guid, ByVal faxNumber As String, <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> ByVal fileContents() As Byte, ByVal fileFormat As String) As Long
            ' The base64Binary attribute on fileContents makes the bytes travel as base64 text
            ' inside the XML body, which enlarges them by about a third: 3,000 bytes become 4,000
            ' characters. The whole file is held in memory and sent in one request.
            Dim results() As Object = Me.Invoke("SendFax", New Object() {accountID, faxNumber, fileContents, fileFormat})
            ' The Long answer comes from results(0); its meaning is defined by the service.
            Return CType(results(0),Long)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SendFaxAsync(ByVal accountID As System.Guid, ByVal faxNumber As String, ByVal fileContents() As Byte, ByVal fileFormat As String)
            ' Forwards with no user state, so concurrent fax submissions cannot be told apart in
            ' the completion event.
            Me.SendFaxAsync(accountID, faxNumber, fileContents, fileFormat, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SendFaxAsync(ByVal accountID As System.Guid, ByVal faxNumber As String, ByVal fileContents() As Byte, ByVal fileFormat As String, ByVal userState As Object)
            ' Shared completion delegate for SendFax async calls, created on first use.
            If (Me.SendFaxOperationCompleted Is Nothing) Then
                Me.SendFaxOperationCompleted = AddressOf Me.OnSendFaxOperationCompleted
            End If
            ' This overload's parameter carries no base64Binary attribute, but because InvokeAsync
            ' reads the metadata of the synchronous SendFax method, the bytes are encoded the same
            ' way.
            Me.InvokeAsync("SendFax", New Object() {accountID, faxNumber, fileContents, fileFormat}, Me.SendFaxOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Called once the SendFax request completes, fails or is cancelled.
        ''' </summary>
        Private Sub OnSendFaxOperationCompleted(ByVal arg As Object)
            ' When no handler is attached to SendFaxCompleted, even a failed send goes unreported.
            If (Not (Me.SendFaxCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Long result, error and cancellation flag reach handlers through the typed
                ' arguments.
                RaiseEvent SendFaxCompleted(Me, New SendFaxCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/FaxPageBalance", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FaxPageBalance(ByVal accountID As System.Guid) As Integer
            ' The Guid account identifier is serialized as its standard string form.
            Dim results() As Object = Me.Invoke("FaxPageBalance", New Object() {accountID})
            ' Integer balance unboxed from the first response element.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FaxPageBalanceAsync(ByVal accountID As System.Guid)
            ' Forwards with a Nothing user state.
            Me.FaxPageBalanceAsync(accountID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FaxPageBalanceAsync(ByVal accountID As System.Guid, ByVal userState As Object)
            ' Created on the first FaxPageBalance async call and reused afterwards.
            If (Me.FaxPageBalanceOperationCompleted Is Nothing) Then
                Me.FaxPageBalanceOperationCompleted = AddressOf Me.OnFaxPageBalanceOperationCompleted
            End If
            ' The single-element array matches the one parameter of the synchronous method.
            Me.InvokeAsync("FaxPageBalance", New Object() {accountID}, Me.FaxPageBalanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for FaxPageBalance.
        ''' </summary>
        Private Sub OnFaxPageBalanceOperationCompleted(ByVal arg As Object)
            ' Skips raising when no handler is attached, losing the balance.
            If (Not (Me.FaxPageBalanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed arguments carry the balance to handlers.
                RaiseEvent FaxPageBalanceCompleted(Me, New FaxPageBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CreditFaxPageBalance", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CreditFaxPageBalance(ByVal accountID As System.Guid, ByVal faxPages As Integer, ByVal totalAmount As Decimal)
            ' No return value: the result array from Invoke is ignored, but the call still blocks
            ' until the response arrives and throws on a fault, so returning normally is the only
            ' sign of success.
            Me.Invoke("CreditFaxPageBalance", New Object() {accountID, faxPages, totalAmount})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreditFaxPageBalanceAsync(ByVal accountID As System.Guid, ByVal faxPages As Integer, ByVal totalAmount As Decimal)
            ' Forwards with no user state.
            Me.CreditFaxPageBalanceAsync(accountID, faxPages, totalAmount, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreditFaxPageBalanceAsync(ByVal accountID As System.Guid, ByVal faxPages As Integer, ByVal totalAmount As Decimal, ByVal userState As Object)
            ' Lazily created completion delegate shared by CreditFaxPageBalance async calls.
            If (Me.CreditFaxPageBalanceOperationCompleted Is Nothing) Then
                Me.CreditFaxPageBalanceOperationCompleted = AddressOf Me.OnCreditFaxPageBalanceOperationCompleted
            End If
            ' Page count and amount are sent as separate elements in the order given here.
            Me.InvokeAsync("CreditFaxPageBalance", New Object() {accountID, faxPages, totalAmount}, Me.CreditFaxPageBalanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for an operation with no result value.
        ''' </summary>
        Private Sub OnCreditFaxPageBalanceOperationCompleted(ByVal arg As Object)
            ' No handler means a failed credit goes unnoticed by the caller.
            If (Not (Me.CreditFaxPageBalanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' With no result to carry, the plain AsyncCompletedEventArgs is used and
                ' invokeArgs.Results is not passed on.
                RaiseEvent CreditFaxPageBalanceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CurrentFaxPagePrice", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CurrentFaxPagePrice() As Decimal
            ' New Object(-1) {} is a zero-length array, since an upper bound of -1 gives zero
            ' elements; it matches an operation with no parameters, so the request body is an
            ' empty wrapper element.
            Dim results() As Object = Me.Invoke("CurrentFaxPagePrice", New Object(-1) {})
            ' The price is unboxed as a Decimal.
            Return CType(results(0),Decimal)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CurrentFaxPagePriceAsync()
            ' Forwards with a Nothing user state.
            Me.CurrentFaxPagePriceAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CurrentFaxPagePriceAsync(ByVal userState As Object)
            ' Shared delegate for CurrentFaxPagePrice async calls, created once per instance.
            If (Me.CurrentFaxPagePriceOperationCompleted Is Nothing) Then
                Me.CurrentFaxPagePriceOperationCompleted = AddressOf Me.OnCurrentFaxPagePriceOperationCompleted
            End If
            ' Sends the same empty argument array as the blocking call.
            Me.InvokeAsync("CurrentFaxPagePrice", New Object(-1) {}, Me.CurrentFaxPagePriceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for CurrentFaxPagePrice.
        ''' </summary>
        Private Sub OnCurrentFaxPagePriceOperationCompleted(ByVal arg As Object)
            ' The price is dropped if CurrentFaxPagePriceCompleted has no subscriber.
            If (Not (Me.CurrentFaxPagePriceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the Decimal price through the typed arguments.
                RaiseEvent CurrentFaxPagePriceCompleted(Me, New CurrentFaxPagePriceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/RouteOptimizationCreditBalance", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RouteOptimizationCreditBalance(ByVal accountID As System.Guid) As Integer
            ' The account Guid is the only input; the result is read the same way as
            ' FaxPageBalance.
            Dim results() As Object = Me.Invoke("RouteOptimizationCreditBalance", New Object() {accountID})
            ' Integer credit balance taken from the first response element.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub RouteOptimizationCreditBalanceAsync(ByVal accountID As System.Guid)
            ' Forwards with no user state.
            Me.RouteOptimizationCreditBalanceAsync(accountID, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RouteOptimizationCreditBalanceAsync(ByVal accountID As System.Guid, ByVal userState As Object)
            ' Created on first use for RouteOptimizationCreditBalance async calls.
            If (Me.RouteOptimizationCreditBalanceOperationCompleted Is Nothing) Then
                Me.RouteOptimizationCreditBalanceOperationCompleted = AddressOf Me.OnRouteOptimizationCreditBalanceOperationCompleted
            End If
            ' Operation name and single-argument array mirror the blocking call.
            Me.InvokeAsync("RouteOptimizationCreditBalance", New Object() {accountID}, Me.RouteOptimizationCreditBalanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for RouteOptimizationCreditBalance.
        ''' </summary>
        Private Sub OnRouteOptimizationCreditBalanceOperationCompleted(ByVal arg As Object)
            ' Without a handler the balance is lost.
            If (Not (Me.RouteOptimizationCreditBalanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed arguments expose the Integer balance to handlers.
                RaiseEvent RouteOptimizationCreditBalanceCompleted(Me, New RouteOptimizationCreditBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CreditRouteOptimizationCreditBalance", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub CreditRouteOptimizationCreditBalance(ByVal accountID As System.Guid, ByVal credits As Integer, ByVal totalAmount As Decimal)
            ' Like CreditFaxPageBalance, this returns nothing; success is known only because no
            ' exception is thrown after the blocking round trip.
            Me.Invoke("CreditRouteOptimizationCreditBalance", New Object() {accountID, credits, totalAmount})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreditRouteOptimizationCreditBalanceAsync(ByVal accountID As System.Guid, ByVal credits As Integer, ByVal totalAmount As Decimal)
            ' Forwards with a Nothing user state.
            Me.CreditRouteOptimizationCreditBalanceAsync(accountID, credits, totalAmount, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CreditRouteOptimizationCreditBalanceAsync(ByVal accountID As System.Guid, ByVal credits As Integer, ByVal totalAmount As Decimal, ByVal userState As Object)
            ' Lazily created, shared completion delegate for this crediting operation.
            If (Me.CreditRouteOptimizationCreditBalanceOperationCompleted Is Nothing) Then
                Me.CreditRouteOptimizationCreditBalanceOperationCompleted = AddressOf Me.OnCreditRouteOptimizationCreditBalanceOperationCompleted
            End If
            ' Credits and amount are sent positionally in this order.
            Me.InvokeAsync("CreditRouteOptimizationCreditBalance", New Object() {accountID, credits, totalAmount}, Me.CreditRouteOptimizationCreditBalanceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for an operation that returns no value.
        ''' </summary>
        Private Sub OnCreditRouteOptimizationCreditBalanceOperationCompleted(ByVal arg As Object)
            ' No handler means errors from the crediting call are not reported.
            If (Not (Me.CreditRouteOptimizationCreditBalanceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Plain AsyncCompletedEventArgs, because there is no result payload.
                RaiseEvent CreditRouteOptimizationCreditBalanceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/RouteOptimizationCreditPrices", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function RouteOptimizationCreditPrices() As String()
            ' Takes no arguments, hence the zero-length array.
            Dim results() As Object = Me.Invoke("RouteOptimizationCreditPrices", New Object(-1) {})
            ' The prices come back as plain strings, so any numeric parsing is left to the caller.
            Return CType(results(0),String())
        End Function
        
        '''<remarks/>
        Public Overloads Sub RouteOptimizationCreditPricesAsync()
            ' Forwards with no user state.
            Me.RouteOptimizationCreditPricesAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub RouteOptimizationCreditPricesAsync(ByVal userState As Object)
            ' Created once for RouteOptimizationCreditPrices async calls.
            If (Me.RouteOptimizationCreditPricesOperationCompleted Is Nothing) Then
                Me.RouteOptimizationCreditPricesOperationCompleted = AddressOf Me.OnRouteOptimizationCreditPricesOperationCompleted
            End If
            ' Same empty argument array as the synchronous call.
            Me.InvokeAsync("RouteOptimizationCreditPrices", New Object(-1) {}, Me.RouteOptimizationCreditPricesOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for RouteOptimizationCreditPrices.
        ''' </summary>
        Private Sub OnRouteOptimizationCreditPricesOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the price list is dropped.
            If (Not (Me.RouteOptimizationCreditPricesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers receive the String array through typed arguments.
                RaiseEvent RouteOptimizationCreditPricesCompleted(Me, New RouteOptimizationCreditPricesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SamplePriceModifiersList", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SamplePriceModifiersList() As System.Data.DataSet
            ' The DataSet is rebuilt from the XML in the response, which carries its schema
            ' together with its rows, so callers receive its tables as the service produced them.
            Dim results() As Object = Me.Invoke("SamplePriceModifiersList", New Object(-1) {})
            ' The cast only converts the already deserialized DataSet reference.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SamplePriceModifiersListAsync()
            ' Forwards with a Nothing user state.
            Me.SamplePriceModifiersListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SamplePriceModifiersListAsync(ByVal userState As Object)
            ' Shared completion delegate for SamplePriceModifiersList async calls.
            If (Me.SamplePriceModifiersListOperationCompleted Is Nothing) Then
                Me.SamplePriceModifiersListOperationCompleted = AddressOf Me.OnSamplePriceModifiersListOperationCompleted
            End If
            ' Parameterless request, like the blocking version.
            Me.InvokeAsync("SamplePriceModifiersList", New Object(-1) {}, Me.SamplePriceModifiersListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for SamplePriceModifiersList.
        ''' </summary>
        Private Sub OnSamplePriceModifiersListOperationCompleted(ByVal arg As Object)
            ' The DataSet is discarded when no handler is attached.
            If (Not (Me.SamplePriceModifiersListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed arguments hand the DataSet to handlers.
                RaiseEvent SamplePriceModifiersListCompleted(Me, New SamplePriceModifiersListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SamplePriceModifiersGetItem", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SamplePriceModifiersGetItem(ByVal id As System.Guid) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' The id Guid selects one item; the return value's base64Binary attribute makes the
            ' response bytes arrive as base64 text that is decoded back into a Byte array.
            Dim results() As Object = Me.Invoke("SamplePriceModifiersGetItem", New Object() {id})
            ' The cast yields the decoded byte array; interpreting its contents is up to the
            ' caller.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub SamplePriceModifiersGetItemAsync(ByVal id As System.Guid)
            ' Forwards with no user state.
            Me.SamplePriceModifiersGetItemAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SamplePriceModifiersGetItemAsync(ByVal id As System.Guid, ByVal userState As Object)
            ' Created on first use for SamplePriceModifiersGetItem async calls.
            If (Me.SamplePriceModifiersGetItemOperationCompleted Is Nothing) Then
                Me.SamplePriceModifiersGetItemOperationCompleted = AddressOf Me.OnSamplePriceModifiersGetItemOperationCompleted
            End If
            ' InvokeAsync uses the synchronous method's metadata, including its base64 return
            ' mapping.
            Me.InvokeAsync("SamplePriceModifiersGetItem", New Object() {id}, Me.SamplePriceModifiersGetItemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for SamplePriceModifiersGetItem.
        ''' </summary>
        Private Sub OnSamplePriceModifiersGetItemOperationCompleted(ByVal arg As Object)
            ' Without a handler the downloaded bytes are lost.
            If (Not (Me.SamplePriceModifiersGetItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed arguments carry the byte array to handlers.
                RaiseEvent SamplePriceModifiersGetItemCompleted(Me, New SamplePriceModifiersGetItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SampleWorkflowList", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SampleWorkflowList() As System.Data.DataSet
            ' Same shape as SamplePriceModifiersList: no arguments and a DataSet rebuilt from the
            ' response XML.
            Dim results() As Object = Me.Invoke("SampleWorkflowList", New Object(-1) {})
            ' Reference cast of the deserialized DataSet.
            Return CType(results(0),System.Data.DataSet)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SampleWorkflowListAsync()
            ' Forwards with a Nothing user state.
            Me.SampleWorkflowListAsync(Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SampleWorkflowListAsync(ByVal userState As Object)
            ' Shared delegate for SampleWorkflowList async calls.
            If (Me.SampleWorkflowListOperationCompleted Is Nothing) Then
                Me.SampleWorkflowListOperationCompleted = AddressOf Me.OnSampleWorkflowListOperationCompleted
            End If
            ' Empty argument array, as in the blocking call.
            Me.InvokeAsync("SampleWorkflowList", New Object(-1) {}, Me.SampleWorkflowListOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for SampleWorkflowList.
        ''' </summary>
        Private Sub OnSampleWorkflowListOperationCompleted(ByVal arg As Object)
            ' Result dropped if SampleWorkflowListCompleted has no subscriber.
            If (Not (Me.SampleWorkflowListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Handlers get the DataSet through typed arguments.
                RaiseEvent SampleWorkflowListCompleted(Me, New SampleWorkflowListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SampleWorkflowGetItem", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SampleWorkflowGetItem(ByVal id As System.Guid) As <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> Byte()
            ' Mirrors SamplePriceModifiersGetItem: a Guid selects the item, and the bytes return
            ' base64-encoded and are decoded on arrival.
            Dim results() As Object = Me.Invoke("SampleWorkflowGetItem", New Object() {id})
            ' Decoded byte array from the first response element.
            Return CType(results(0),Byte())
        End Function
        
        '''<remarks/>
        Public Overloads Sub SampleWorkflowGetItemAsync(ByVal id As System.Guid)
            ' Forwards with no user state.
            Me.SampleWorkflowGetItemAsync(id, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SampleWorkflowGetItemAsync(ByVal id As System.Guid, ByVal userState As Object)
            ' Created once for SampleWorkflowGetItem async calls.
            If (Me.SampleWorkflowGetItemOperationCompleted Is Nothing) Then
                Me.SampleWorkflowGetItemOperationCompleted = AddressOf Me.OnSampleWorkflowGetItemOperationCompleted
            End If
            ' Reuses the synchronous method's metadata through the operation name.
            Me.InvokeAsync("SampleWorkflowGetItem", New Object() {id}, Me.SampleWorkflowGetItemOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion callback for SampleWorkflowGetItem.
        ''' </summary>
        Private Sub OnSampleWorkflowGetItemOperationCompleted(ByVal arg As Object)
            ' The bytes are lost when no handler is attached.
            If (Not (Me.SampleWorkflowGetItemCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Typed arguments pass the byte array to handlers.
                RaiseEvent SampleWorkflowGetItemCompleted(Me, New SampleWorkflowGetItemCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/LogActivity", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LogActivity(ByVal ProgramType As Integer, ByVal CompanyID As String, ByVal UserID As System.Guid, ByVal UserName As String, ByVal UserFullName As String, ByVal LoggedInNow As Boolean, ByVal TotalTimeInSeconds As Long, ByVal ProgramVersion As String)
            ' Eight arguments are sent positionally, so their order must match the parameter list
            ' exactly. Only a blocking form is shown here, so each call holds the caller for a
            ' full round trip, and a fault or network failure propagates as an exception to the
            ' caller.
            Me.Invoke("LogActivity", New Object() {ProgramType, CompanyID, UserID, UserName, UserFullName, LoggedInNow, TotalTimeInSeconds, ProgramVersion})
        End Sub
        
    End Class
    
End Namespace
