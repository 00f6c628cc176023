' Client-side proxy calls for a SOAP web service covering change orders, invoices, card and
' express-checkout payments, saved card details, registration-key checks and address or
' postal-code geocoding. Every call goes through the SoapHttpClientProtocol base class. Most
' operations have a blocking method that passes its arguments to Invoke and casts the first
' returned object, plus a pair of Async overloads that hand the same arguments to InvokeAsync.
' Each async path stores a completion callback in a per-operation field the first time it runs.
' When the request ends, that callback turns the InvokeCompletedEventArgs into a typed event,
' raised only if a handler is attached. Every argument array must keep the exact order of its
' method signature, because the base class pairs values with SOAP parameters by position.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace DalraBex.DataUtilities.OTCDService
    
    Partial Public Class Service
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
        
        '''<remarks/>
        Public Overloads Sub CreateChangeOrderAsync(ByVal accountID As System.Guid, ByVal paymentMethod As Integer, ByVal subscriptionPlan As Integer, ByVal effectiveDate As Date, ByVal userState As Object)
            ' The completion delegate is built on the first async call and cached in this field.
            ' Later calls reuse the same delegate rather than allocating a new one for each
            ' request.
            If (Me.CreateChangeOrderOperationCompleted Is Nothing) Then
                ' Binding to this instance's handler routes every CreateChangeOrder completion
                ' through OnCreateChangeOrderOperationCompleted below.
                Me.CreateChangeOrderOperationCompleted = AddressOf Me.OnCreateChangeOrderOperationCompleted
            End If
            ' Four values in signature order: accountID, paymentMethod, subscriptionPlan,
            ' effectiveDate. The base class matches them to the SOAP parameters of the
            ' CreateChangeOrder method by position. InvokeAsync returns at once while the request
            ' runs in the background.
            Me.InvokeAsync("CreateChangeOrder", New Object() {accountID, paymentMethod, subscriptionPlan, effectiveDate}, Me.CreateChangeOrderOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Receives the InvokeCompletedEventArgs that the base class passes when the
        ''' CreateChangeOrder request finishes, fails or is cancelled. The base class posts it
        ''' through the AsyncOperation created when InvokeAsync started, so a caller with a
        ''' synchronization context gets it on that context.
        ''' </summary>
        Private Sub OnCreateChangeOrderOperationCompleted(ByVal arg As Object)
            ' CreateChangeOrderCompletedEvent is the backing delegate of the event. With no
            ' handler attached it is Nothing, and the outcome, including any Error, is not passed
            ' on anywhere.
            If (Not (Me.CreateChangeOrderCompletedEvent) Is Nothing) Then
                ' The callback signature only allows Object, so the argument is cast back to the
                ' InvokeCompletedEventArgs the base class supplies.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CreateChangeOrder has no return value, so a plain AsyncCompletedEventArgs
                ' carries Error, Cancelled and UserState, with no Results.
                RaiseEvent CreateChangeOrderCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/InsertInvoice", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub InsertInvoice(ByVal accountID As System.Guid, ByVal totalAmount As Decimal, ByVal description As String)
            ' Invoke serializes the three values, waits for the reply, and throws on a SOAP fault
            ' or transport failure. The returned array is discarded because InsertInvoice is a
            ' Sub.
            Me.Invoke("InsertInvoice", New Object() {accountID, totalAmount, description})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InsertInvoiceAsync(ByVal accountID As System.Guid, ByVal totalAmount As Decimal, ByVal description As String)
            ' The short overload passes Nothing as userState, so the completed event's UserState
            ' is Nothing. A caller that starts several InsertInvoice requests at once and needs to
            ' tell their completions apart uses the overload that takes userState.
            Me.InsertInvoiceAsync(accountID, totalAmount, description, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub InsertInvoiceAsync(ByVal accountID As System.Guid, ByVal totalAmount As Decimal, ByVal description As String, ByVal userState As Object)
            ' Lazy set-up of the shared completion delegate, done once per proxy instance.
            If (Me.InsertInvoiceOperationCompleted Is Nothing) Then
                Me.InsertInvoiceOperationCompleted = AddressOf Me.OnInsertInvoiceOperationCompleted
            End If
            ' The array order accountID, totalAmount, description mirrors InsertInvoice's
            ' signature. userState travels unchanged to the completed event's UserState and is
            ' also the value CancelAsync matches on.
            Me.InvokeAsync("InsertInvoice", New Object() {accountID, totalAmount, description}, Me.InsertInvoiceOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for InsertInvoiceAsync; it runs once per started request.
        ''' </summary>
        Private Sub OnInsertInvoiceOperationCompleted(ByVal arg As Object)
            ' Without a subscriber the result is discarded, so success and failure look the same
            ' to the caller.
            If (Not (Me.InsertInvoiceCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' As with the other Subs, only Error, Cancelled and UserState are forwarded,
                ' because InsertInvoice produces no value.
                RaiseEvent InsertInvoiceCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CaptureExpressCheckoutPayment", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CaptureExpressCheckoutPayment(ByVal amount As Decimal, ByVal returnURL As String, ByVal cancelURL As String, ByVal orderDescription As String) As SetExpressCheckoutResponseType
            ' Invoke returns an Object array whose slot 0 holds the deserialized return value. Any
            ' ByRef values would follow it, but every parameter here is ByVal.
            Dim results() As Object = Me.Invoke("CaptureExpressCheckoutPayment", New Object() {amount, returnURL, cancelURL, orderDescription})
            ' CType converts slot 0 to SetExpressCheckoutResponseType. For a reference type, a
            ' Nothing slot comes back as Nothing, so callers check the result before reading its
            ' members.
            Return CType(results(0),SetExpressCheckoutResponseType)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CaptureExpressCheckoutPaymentAsync(ByVal amount As Decimal, ByVal returnURL As String, ByVal cancelURL As String, ByVal orderDescription As String)
            ' Forwards with userState Nothing. The four payment arguments keep their order, so
            ' amount stays first and orderDescription last.
            Me.CaptureExpressCheckoutPaymentAsync(amount, returnURL, cancelURL, orderDescription, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CaptureExpressCheckoutPaymentAsync(ByVal amount As Decimal, ByVal returnURL As String, ByVal cancelURL As String, ByVal orderDescription As String, ByVal userState As Object)
            ' The callback field is filled only if empty, so a handler already stored there is
            ' kept.
            If (Me.CaptureExpressCheckoutPaymentOperationCompleted Is Nothing) Then
                Me.CaptureExpressCheckoutPaymentOperationCompleted = AddressOf Me.OnCaptureExpressCheckoutPaymentOperationCompleted
            End If
            ' amount, returnURL, cancelURL and orderDescription are sent as indices 0 to 3. The
            ' values are not checked on the client before sending.
            Me.InvokeAsync("CaptureExpressCheckoutPayment", New Object() {amount, returnURL, cancelURL, orderDescription}, Me.CaptureExpressCheckoutPaymentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs when CaptureExpressCheckoutPaymentAsync completes, after the base class has tried
        ''' to deserialize the response.
        ''' </summary>
        Private Sub OnCaptureExpressCheckoutPaymentOperationCompleted(ByVal arg As Object)
            ' Nothing is raised unless a CaptureExpressCheckoutPaymentCompleted handler is
            ' attached.
            If (Not (Me.CaptureExpressCheckoutPaymentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Unlike the Sub-based operations, this passes invokeArgs.Results into
                ' CaptureExpressCheckoutPaymentCompletedEventArgs, so the handler can reach the
                ' returned object along with Error and Cancelled.
                RaiseEvent CaptureExpressCheckoutPaymentCompleted(Me, New CaptureExpressCheckoutPaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetExpressCheckoutDetails", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GetExpressCheckoutDetails(ByVal token As String) As GetExpressCheckoutDetailsResponseType
            ' A single token argument forms the whole request body.
            Dim results() As Object = Me.Invoke("GetExpressCheckoutDetails", New Object() {token})
            ' Slot 0 is cast to GetExpressCheckoutDetailsResponseType. An empty reply leaves
            ' Nothing here rather than throwing.
            Return CType(results(0),GetExpressCheckoutDetailsResponseType)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GetExpressCheckoutDetailsAsync(ByVal token As String)
            ' Convenience overload; the completion cannot be told apart from others by UserState,
            ' because it is Nothing.
            Me.GetExpressCheckoutDetailsAsync(token, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GetExpressCheckoutDetailsAsync(ByVal token As String, ByVal userState As Object)
            ' First async use of this operation creates the delegate; every later
            ' GetExpressCheckoutDetailsAsync call on the same instance shares it.
            If (Me.GetExpressCheckoutDetailsOperationCompleted Is Nothing) Then
                Me.GetExpressCheckoutDetailsOperationCompleted = AddressOf Me.OnGetExpressCheckoutDetailsOperationCompleted
            End If
            ' The request goes out with one parameter. The callback and userState are handed to
            ' the base class, which keeps them until the reply arrives.
            Me.InvokeAsync("GetExpressCheckoutDetails", New Object() {token}, Me.GetExpressCheckoutDetailsOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Bridges the base class callback to the public GetExpressCheckoutDetailsCompleted event.
        ''' </summary>
        Private Sub OnGetExpressCheckoutDetailsOperationCompleted(ByVal arg As Object)
            If (Not (Me.GetExpressCheckoutDetailsCompletedEvent) Is Nothing) Then
                ' The base class supplies InvokeCompletedEventArgs here, so this cast matches what
                ' InvokeAsync passes to its callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Results array is wrapped in GetExpressCheckoutDetailsCompletedEventArgs,
                ' giving the handler the response together with Error, Cancelled and UserState.
                RaiseEvent GetExpressCheckoutDetailsCompleted(Me, New GetExpressCheckoutDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/DoExpressCheckoutPayment", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DoExpressCheckoutPayment(ByVal token As String, ByVal payerID As String, ByVal amount As Decimal, ByVal orderDescription As String) As DoExpressCheckoutPaymentResponseType
            ' Four values in order: token, payerID, amount, orderDescription. The base class pairs
            ' them by position with DoExpressCheckoutPayment's SOAP parameters.
            Dim results() As Object = Me.Invoke("DoExpressCheckoutPayment", New Object() {token, payerID, amount, orderDescription})
            ' The first element of the reply array is cast to DoExpressCheckoutPaymentResponseType
            ' and returned to the caller.
            Return CType(results(0),DoExpressCheckoutPaymentResponseType)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DoExpressCheckoutPaymentAsync(ByVal token As String, ByVal payerID As String, ByVal amount As Decimal, ByVal orderDescription As String)
            ' Delegates to the five-argument overload with userState Nothing.
            Me.DoExpressCheckoutPaymentAsync(token, payerID, amount, orderDescription, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DoExpressCheckoutPaymentAsync(ByVal token As String, ByVal payerID As String, ByVal amount As Decimal, ByVal orderDescription As String, ByVal userState As Object)
            ' Reuses the DoExpressCheckoutPayment delegate once it exists, so repeated calls do
            ' not rebind it.
            If (Me.DoExpressCheckoutPaymentOperationCompleted Is Nothing) Then
                Me.DoExpressCheckoutPaymentOperationCompleted = AddressOf Me.OnDoExpressCheckoutPaymentOperationCompleted
            End If
            ' Same argument order as the blocking DoExpressCheckoutPayment above. The two arrays
            ' must change together, or the async request would send values under the wrong
            ' parameters.
            Me.InvokeAsync("DoExpressCheckoutPayment", New Object() {token, payerID, amount, orderDescription}, Me.DoExpressCheckoutPaymentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Invoked by the base class once the DoExpressCheckoutPayment request has ended in any
        ''' way.
        ''' </summary>
        Private Sub OnDoExpressCheckoutPaymentOperationCompleted(ByVal arg As Object)
            If (Not (Me.DoExpressCheckoutPaymentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Hands the raw Results array to DoExpressCheckoutPaymentCompletedEventArgs, which
                ' exposes the outcome to the handler.
                RaiseEvent DoExpressCheckoutPaymentCompleted(Me, New DoExpressCheckoutPaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CapturePayment", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function CapturePayment(ByVal amount As Decimal, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String, ByVal orderDescription As String) As DoDirectPaymentResponseType
            ' Fourteen values are sent in signature order, from amount at index 0 to
            ' orderDescription at index 13; ccExpireMonth and ccExpireYear are the Integers at
            ' indices 5 and 6. Adding or moving a parameter means updating the signature, this
            ' array and the async array together.
            Dim results() As Object = Me.Invoke("CapturePayment", New Object() {amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription})
            ' Slot 0 is cast to DoDirectPaymentResponseType, a type whose name differs from the
            ' method's.
            Return CType(results(0),DoDirectPaymentResponseType)
        End Function
        
        '''<remarks/>
        Public Overloads Sub CapturePaymentAsync(ByVal amount As Decimal, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String, ByVal orderDescription As String)
            ' Passes all fourteen card and order fields through unchanged, adding Nothing as
            ' userState.
            Me.CapturePaymentAsync(amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub CapturePaymentAsync(ByVal amount As Decimal, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String, ByVal orderDescription As String, ByVal userState As Object)
            ' The CapturePayment callback is created lazily, like the other operations' callbacks,
            ' and kept for the life of the proxy.
            If (Me.CapturePaymentOperationCompleted Is Nothing) Then
                Me.CapturePaymentOperationCompleted = AddressOf Me.OnCapturePaymentOperationCompleted
            End If
            ' Mirrors the blocking CapturePayment array element for element, so both paths send
            ' identical requests.
            Me.InvokeAsync("CapturePayment", New Object() {amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription}, Me.CapturePaymentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for CapturePaymentAsync.
        ''' </summary>
        Private Sub OnCapturePaymentOperationCompleted(ByVal arg As Object)
            ' Returns without action when no handler is attached to CapturePaymentCompleted.
            If (Not (Me.CapturePaymentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' CapturePaymentCompletedEventArgs receives Results so the handler can reach the
                ' returned value.
                RaiseEvent CapturePaymentCompleted(Me, New CapturePaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SubmitPayment", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubmitPayment(ByVal accountID As System.Guid, ByVal amount As Decimal, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String, ByVal orderDescription As String) As Boolean
            ' Fifteen values: the same card fields as CapturePayment with accountID added at index
            ' 0, so each later field sits one index higher than in CapturePayment. For example,
            ' ccCVV moves from index 7 to index 8.
            Dim results() As Object = Me.Invoke("SubmitPayment", New Object() {accountID, amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription})
            ' Slot 0 is converted to Boolean. With Option Strict Off this is a late-bound
            ' conversion, and a Nothing value yields False rather than an exception.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SubmitPaymentAsync(ByVal accountID As System.Guid, ByVal amount As Decimal, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String, ByVal orderDescription As String)
            ' Forwards all fifteen arguments with userState Nothing.
            Me.SubmitPaymentAsync(accountID, amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubmitPaymentAsync(ByVal accountID As System.Guid, ByVal amount As Decimal, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String, ByVal orderDescription As String, ByVal userState As Object)
            ' Creates the SubmitPayment completion delegate only once per proxy instance.
            If (Me.SubmitPaymentOperationCompleted Is Nothing) Then
                Me.SubmitPaymentOperationCompleted = AddressOf Me.OnSubmitPaymentOperationCompleted
            End If
            ' Must list accountID first, then amount, exactly as in the blocking SubmitPayment, or
            ' the server receives shifted values.
            Me.InvokeAsync("SubmitPayment", New Object() {accountID, amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription}, Me.SubmitPaymentOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Bridges the base class callback to SubmitPaymentCompleted.
        ''' </summary>
        Private Sub OnSubmitPaymentOperationCompleted(ByVal arg As Object)
            If (Not (Me.SubmitPaymentCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' SubmitPaymentCompletedEventArgs gets the Results array holding the Boolean
                ' outcome, plus Error, Cancelled and UserState.
                RaiseEvent SubmitPaymentCompleted(Me, New SubmitPaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SubmitPayment_PayPal", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SubmitPayment_PayPal(ByVal token As String, ByVal payerID As String, ByVal accountID As System.Guid, ByVal amount As Decimal, ByVal orderDescription As String) As Boolean
            ' Order here is token, payerID, accountID, amount, orderDescription. accountID is
            ' third, unlike SubmitPayment where it is first, so arrays copied between the two must
            ' be reordered.
            Dim results() As Object = Me.Invoke("SubmitPayment_PayPal", New Object() {token, payerID, accountID, amount, orderDescription})
            ' Boolean conversion of slot 0, with the same Nothing-to-False behavior as
            ' SubmitPayment.
            Return CType(results(0),Boolean)
        End Function
        
        '''<remarks/>
        Public Overloads Sub SubmitPayment_PayPalAsync(ByVal token As String, ByVal payerID As String, ByVal accountID As System.Guid, ByVal amount As Decimal, ByVal orderDescription As String)
            ' Short form with no userState.
            Me.SubmitPayment_PayPalAsync(token, payerID, accountID, amount, orderDescription, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SubmitPayment_PayPalAsync(ByVal token As String, ByVal payerID As String, ByVal accountID As System.Guid, ByVal amount As Decimal, ByVal orderDescription As String, ByVal userState As Object)
            ' Lazy creation of the SubmitPayment_PayPal callback.
            If (Me.SubmitPayment_PayPalOperationCompleted Is Nothing) Then
                Me.SubmitPayment_PayPalOperationCompleted = AddressOf Me.OnSubmitPayment_PayPalOperationCompleted
            End If
            ' Same five-element order as the blocking SubmitPayment_PayPal call.
            Me.InvokeAsync("SubmitPayment_PayPal", New Object() {token, payerID, accountID, amount, orderDescription}, Me.SubmitPayment_PayPalOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once the SubmitPayment_PayPal request completes, fails or is cancelled.
        ''' </summary>
        Private Sub OnSubmitPayment_PayPalOperationCompleted(ByVal arg As Object)
            If (Not (Me.SubmitPayment_PayPalCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results are wrapped in SubmitPayment_PayPalCompletedEventArgs for the handler.
                RaiseEvent SubmitPayment_PayPalCompleted(Me, New SubmitPayment_PayPalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SaveCCInformation", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SaveCCInformation(ByVal accountID As System.Guid, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal autoPay As Boolean, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String)
            ' Fourteen values with no amount. autoPay, a Boolean, sits at index 9 between
            ' ccZipCode and ccStreet1, so this order differs from CapturePayment's card fields
            ' after the zip code. The reply array is discarded because this is a Sub.
            Me.Invoke("SaveCCInformation", New Object() {accountID, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, autoPay, ccStreet1, ccCity, ccState, ccCountry})
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveCCInformationAsync(ByVal accountID As System.Guid, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal autoPay As Boolean, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String)
            ' Passes every field through and appends Nothing as userState.
            Me.SaveCCInformationAsync(accountID, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, autoPay, ccStreet1, ccCity, ccState, ccCountry, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub SaveCCInformationAsync(ByVal accountID As System.Guid, ByVal ccNumber As String, ByVal ccType As String, ByVal ccFirstName As String, ByVal ccLastName As String, ByVal ccExpireMonth As Integer, ByVal ccExpireYear As Integer, ByVal ccCVV As String, ByVal ccZipCode As String, ByVal autoPay As Boolean, ByVal ccStreet1 As String, ByVal ccCity As String, ByVal ccState As String, ByVal ccCountry As String, ByVal userState As Object)
            ' Callback field for SaveCCInformation, filled on first use.
            If (Me.SaveCCInformationOperationCompleted Is Nothing) Then
                Me.SaveCCInformationOperationCompleted = AddressOf Me.OnSaveCCInformationOperationCompleted
            End If
            ' Keeps autoPay at index 9, matching the blocking SaveCCInformation array.
            Me.InvokeAsync("SaveCCInformation", New Object() {accountID, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, autoPay, ccStreet1, ccCity, ccState, ccCountry}, Me.SaveCCInformationOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for SaveCCInformationAsync.
        ''' </summary>
        Private Sub OnSaveCCInformationOperationCompleted(ByVal arg As Object)
            If (Not (Me.SaveCCInformationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' SaveCCInformation has no return value, so only Error, Cancelled and UserState
                ' reach the handler through a plain AsyncCompletedEventArgs.
                RaiseEvent SaveCCInformationCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/DemoRegistrationKeyValid", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DemoRegistrationKeyValid(ByVal registrationKey As String, ByVal fromProgram As Integer) As Integer
            ' Two values: registrationKey at index 0 and fromProgram at index 1.
            Dim results() As Object = Me.Invoke("DemoRegistrationKeyValid", New Object() {registrationKey, fromProgram})
            ' Slot 0 is converted to Integer. This code attaches no meaning to the number; callers
            ' interpret it. A Nothing slot would convert to 0.
            Return CType(results(0),Integer)
        End Function
        
        '''<remarks/>
        Public Overloads Sub DemoRegistrationKeyValidAsync(ByVal registrationKey As String, ByVal fromProgram As Integer)
            ' Delegates with userState Nothing.
            Me.DemoRegistrationKeyValidAsync(registrationKey, fromProgram, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub DemoRegistrationKeyValidAsync(ByVal registrationKey As String, ByVal fromProgram As Integer, ByVal userState As Object)
            ' Creates the DemoRegistrationKeyValid callback once, then reuses it.
            If (Me.DemoRegistrationKeyValidOperationCompleted Is Nothing) Then
                Me.DemoRegistrationKeyValidOperationCompleted = AddressOf Me.OnDemoRegistrationKeyValidOperationCompleted
            End If
            ' Argument order matches the blocking DemoRegistrationKeyValid call.
            Me.InvokeAsync("DemoRegistrationKeyValid", New Object() {registrationKey, fromProgram}, Me.DemoRegistrationKeyValidOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Raises DemoRegistrationKeyValidCompleted when a subscriber exists.
        ''' </summary>
        Private Sub OnDemoRegistrationKeyValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.DemoRegistrationKeyValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The Integer reply travels inside Results to
                ' DemoRegistrationKeyValidCompletedEventArgs.
                RaiseEvent DemoRegistrationKeyValidCompleted(Me, New DemoRegistrationKeyValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GeocodeAddressWithBing", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeocodeAddressWithBing(ByVal accountID As System.Guid, ByVal address As String, ByVal region As String) As String
            ' Takes the same three inputs as GeocodeAddress below but returns a String instead of
            ' FindResults, so the two are not interchangeable for callers.
            Dim results() As Object = Me.Invoke("GeocodeAddressWithBing", New Object() {accountID, address, region})
            ' A Nothing slot stays Nothing after the String cast, so an empty reply is not turned
            ' into an empty string.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GeocodeAddressWithBingAsync(ByVal accountID As System.Guid, ByVal address As String, ByVal region As String)
            ' Forwards accountID, address and region with Nothing as userState.
            Me.GeocodeAddressWithBingAsync(accountID, address, region, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GeocodeAddressWithBingAsync(ByVal accountID As System.Guid, ByVal address As String, ByVal region As String, ByVal userState As Object)
            ' Lazy set-up of the GeocodeAddressWithBing delegate.
            If (Me.GeocodeAddressWithBingOperationCompleted Is Nothing) Then
                Me.GeocodeAddressWithBingOperationCompleted = AddressOf Me.OnGeocodeAddressWithBingOperationCompleted
            End If
            ' Three parameters in signature order: accountID, address, region.
            Me.InvokeAsync("GeocodeAddressWithBing", New Object() {accountID, address, region}, Me.GeocodeAddressWithBingOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion bridge for GeocodeAddressWithBingAsync.
        ''' </summary>
        Private Sub OnGeocodeAddressWithBingOperationCompleted(ByVal arg As Object)
            If (Not (Me.GeocodeAddressWithBingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Passes Results so the handler receives the String reply.
                RaiseEvent GeocodeAddressWithBingCompleted(Me, New GeocodeAddressWithBingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GeocodeAddress", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeocodeAddress(ByVal accountID As System.Guid, ByVal address As String, ByVal region As String) As FindResults
            ' Identical argument array to GeocodeAddressWithBing; only the remote method name and
            ' the result type differ.
            Dim results() As Object = Me.Invoke("GeocodeAddress", New Object() {accountID, address, region})
            ' Slot 0 is cast to FindResults, a reference type, so Nothing is possible and callers
            ' check for it.
            Return CType(results(0),FindResults)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GeocodeAddressAsync(ByVal accountID As System.Guid, ByVal address As String, ByVal region As String)
            ' Short overload with Nothing as userState.
            Me.GeocodeAddressAsync(accountID, address, region, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GeocodeAddressAsync(ByVal accountID As System.Guid, ByVal address As String, ByVal region As String, ByVal userState As Object)
            ' Creates the GeocodeAddress callback on first use.
            If (Me.GeocodeAddressOperationCompleted Is Nothing) Then
                Me.GeocodeAddressOperationCompleted = AddressOf Me.OnGeocodeAddressOperationCompleted
            End If
            ' Starts the GeocodeAddress request without blocking the caller.
            Me.InvokeAsync("GeocodeAddress", New Object() {accountID, address, region}, Me.GeocodeAddressOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Runs once the GeocodeAddress request ends.
        ''' </summary>
        Private Sub OnGeocodeAddressOperationCompleted(ByVal arg As Object)
            If (Not (Me.GeocodeAddressCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Wraps Results in GeocodeAddressCompletedEventArgs so the handler can reach the
                ' FindResults value.
                RaiseEvent GeocodeAddressCompleted(Me, New GeocodeAddressCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/FindMisc", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function FindMisc(ByVal postalCode As String, ByVal placeOrCategory As String, ByVal region As String) As String
            ' Sends postalCode, placeOrCategory and region, in that order, to FindMisc. Swapping
            ' the first two strings compiles but sends each value under the other's parameter.
            Dim results() As Object = Me.Invoke("FindMisc", New Object() {postalCode, placeOrCategory, region})
            ' The String result is returned as-is; this code does not parse it.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub FindMiscAsync(ByVal postalCode As String, ByVal placeOrCategory As String, ByVal region As String)
            ' Delegates to the four-argument FindMiscAsync with userState Nothing.
            Me.FindMiscAsync(postalCode, placeOrCategory, region, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub FindMiscAsync(ByVal postalCode As String, ByVal placeOrCategory As String, ByVal region As String, ByVal userState As Object)
            ' FindMisc callback, cached after the first async call.
            If (Me.FindMiscOperationCompleted Is Nothing) Then
                Me.FindMiscOperationCompleted = AddressOf Me.OnFindMiscOperationCompleted
            End If
            ' Same three-string order as the blocking FindMisc.
            Me.InvokeAsync("FindMisc", New Object() {postalCode, placeOrCategory, region}, Me.FindMiscOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion handler for FindMiscAsync.
        ''' </summary>
        Private Sub OnFindMiscOperationCompleted(ByVal arg As Object)
            If (Not (Me.FindMiscCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results go to FindMiscCompletedEventArgs for the handler.
                RaiseEvent FindMiscCompleted(Me, New FindMiscCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GeocodePostalCode", RequestNamespace:="http://dratelor.com/dalrabex/webservices/", ResponseNamespace:="http://dratelor.com/dalrabex/webservices/", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function GeocodePostalCode(ByVal postalCode As String, ByVal region As String) As String
            ' Two strings, postalCode then region. Unlike GeocodeAddress, no accountID is sent.
            Dim results() As Object = Me.Invoke("GeocodePostalCode", New Object() {postalCode, region})
            ' Returns slot 0 as a String, or Nothing if the reply carried no value.
            Return CType(results(0),String)
        End Function
        
        '''<remarks/>
        Public Overloads Sub GeocodePostalCodeAsync(ByVal postalCode As String, ByVal region As String)
            ' Short overload with Nothing as userState.
            Me.GeocodePostalCodeAsync(postalCode, region, Nothing)
        End Sub
        
        '''<remarks/>
        Public Overloads Sub GeocodePostalCodeAsync(ByVal postalCode As String, ByVal region As String, ByVal userState As Object)
            ' GeocodePostalCode callback, created once per proxy instance.
            If (Me.GeocodePostalCodeOperationCompleted Is Nothing) Then
                Me.GeocodePostalCodeOperationCompleted = AddressOf Me.OnGeocodePostalCodeOperationCompleted
            End If
            ' Same two-element order as the blocking GeocodePostalCode.
            Me.InvokeAsync("GeocodePostalCode", New Object() {postalCode, region}, Me.GeocodePostalCodeOperationCompleted, userState)
        End Sub
        
        ''' <summary>
        ''' Completion bridge for the last operation in this class.
        ''' </summary>
        Private Sub OnGeocodePostalCodeOperationCompleted(ByVal arg As Object)
            If (Not (Me.GeocodePostalCodeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' GeocodePostalCodeCompletedEventArgs receives the Results array with the String
                ' reply, alongside Error, Cancelled and UserState.
                RaiseEvent GeocodePostalCodeCompleted(Me, New GeocodePostalCodeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub
        
    End Class
    
End Namespace
