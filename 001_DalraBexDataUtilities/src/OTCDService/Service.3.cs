/*
 * Exposes a set of remote SOAP operations as methods of one client proxy class that calls them
 * over HTTP. Each operation comes as a blocking method plus a pair of async methods. The blocking
 * method hands the operation name and an ordered argument array to Invoke and casts the first
 * result. The async overload without a user state forwards null to the full overload. That
 * overload lazily caches a SendOrPostCallback in a per-operation field, then starts InvokeAsync.
 * When the call finishes, a private handler turns the InvokeCompletedEventArgs into a typed
 * completion event, but only if someone has subscribed.
 */
#pragma warning disable 1591

namespace DalraBex.DataUtilities.OTCDService {
    using System;
    using System.Web.Services;
    using System.Runtime.CompilerServices;
    using System.Xml.Serialization;
    using System.ComponentModel;
    using System.Data;
    
    public partial class Service : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Completion callback for AvailableApplicationFeatures. It is handed to InvokeAsync
        /// through the cached delegate, and the framework calls it with an InvokeCompletedEventArgs
        /// boxed as object once the call has finished, failed or been cancelled.
        /// </summary>
        private void OnAvailableApplicationFeaturesOperationCompleted(object arg) {
            // With no subscriber the result, error and cancel flag are all dropped, so a caller
            // that never attaches a handler gets no signal that the call ended.
            if((this.AvailableApplicationFeaturesCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are passed through unchanged. The typed
                // event args read the value out of Results, so any server error reaches the
                // subscriber only through Error, not as a thrown exception.
                this.AvailableApplicationFeaturesCompletedEvent(this, new AvailableApplicationFeaturesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Document-literal, wrapped style: the arguments are serialized as child elements of one
        /// element named after the operation in the request namespace. The first string is sent as
        /// the SOAP action, so it must match the server's action for this operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountSubscriptionPlan", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int AccountSubscriptionPlan(System.Guid accountID) {
            // Invoke finds this method by the given name through reflection and serializes the
            // array against its parameter list, so the string must equal the method's name and the
            // array must list the parameters in declared order. A SOAP fault from the server
            // surfaces here as a thrown exception rather than as a result.
            object[] results = this.Invoke("AccountSubscriptionPlan", new object[] {
                        accountID});
            // Element 0 holds the return value. Unboxing to int throws if the response carried no
            // value, because a null object cannot be cast to a value type.
            return ((int)(results[0]));
        }

        /// <summary>
        /// Async call with no user state: it forwards null, so the completion event's UserState is
        /// null and this call cannot be told apart from other calls that also have null state.
        /// </summary>
        public void AccountSubscriptionPlanAsync(System.Guid accountID) {
            this.AccountSubscriptionPlanAsync(accountID, null);
        }

        /// <summary>
        /// Starts the call and returns right away. The result arrives through the completion event,
        /// and userState comes back in that event's args and can be passed to CancelAsync to cancel
        /// this call.
        /// </summary>
        public void AccountSubscriptionPlanAsync(System.Guid accountID, object userState) {
            // The callback delegate is created once and kept in a field, so later calls reuse the
            // same instance instead of allocating a new one each time. The unsynchronized null
            // check is harmless, because two racing threads would only both build an equivalent
            // delegate.
            if ((this.AccountSubscriptionPlanOperationCompleted == null)) {
                this.AccountSubscriptionPlanOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAccountSubscriptionPlanOperationCompleted);
            }
            // InvokeAsync captures the caller's synchronization context, so the cached callback
            // and then the completion event run on that context, for example the UI thread when
            // started from one.
            this.InvokeAsync("AccountSubscriptionPlan", new object[] {
                        accountID}, this.AccountSubscriptionPlanOperationCompleted, userState);
        }

        /// <summary>
        /// Turns the raw completion args into AccountSubscriptionPlanCompletedEventArgs, whose
        /// result is read from Results when a subscriber asks for it.
        /// </summary>
        private void OnAccountSubscriptionPlanOperationCompleted(object arg) {
            if ((this.AccountSubscriptionPlanCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AccountSubscriptionPlanCompletedEvent(this, new AccountSubscriptionPlanCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Same document-literal wrapped binding as the other operations. Only the action name and
        /// the method name change.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountSummary", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet AccountSummary(System.Guid accountID) {
            // The single argument is the account Guid. A Guid is a value type, so it cannot be
            // null, and an empty Guid is sent as is.
            object[] results = this.Invoke("AccountSummary", new object[] {
                        accountID});
            // A reference cast, so a null element 0 comes back as a null DataSet instead of
            // throwing. Callers should check for null before reading tables.
            return ((System.Data.DataSet)(results[0]));
        }
        
        public void AccountSummaryAsync(System.Guid accountID) {
            this.AccountSummaryAsync(accountID, null);
        }
        
        /// <summary>
        /// The same lazy-cache-then-InvokeAsync sequence as the other operations, with its own
        /// delegate field, so completions of different operations never share a handler.
        /// </summary>
        public void AccountSummaryAsync(System.Guid accountID, object userState) {
            if ((this.AccountSummaryOperationCompleted == null)) {
                this.AccountSummaryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAccountSummaryOperationCompleted);
            }
            this.InvokeAsync("AccountSummary", new object[] {
                        accountID}, this.AccountSummaryOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises AccountSummaryCompletedEvent with the DataSet still inside Results. The typed
        /// args object unpacks it.
        /// </summary>
        private void OnAccountSummaryOperationCompleted(object arg) {
            if ((this.AccountSummaryCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AccountSummaryCompletedEvent(this, new AccountSummaryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/AccountBalance", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string AccountBalance(System.Guid accountID) {
            // The balance comes back as a string, not a number, so any parsing or formatting is up
            // to the caller.
            object[] results = this.Invoke("AccountBalance", new object[] {
                        accountID});
            // A string cast passes null through, so an empty response yields null rather than an
            // exception.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Forwards a null user state to the overload below.
        /// </summary>
        public void AccountBalanceAsync(System.Guid accountID) {
            this.AccountBalanceAsync(accountID, null);
        }
        
        /// <summary>
        /// The account Guid is the only payload. The result reaches the caller through
        /// AccountBalanceCompletedEvent.
        /// </summary>
        public void AccountBalanceAsync(System.Guid accountID, object userState) {
            if ((this.AccountBalanceOperationCompleted == null)) {
                this.AccountBalanceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAccountBalanceOperationCompleted);
            }
            this.InvokeAsync("AccountBalance", new object[] {
                        accountID}, this.AccountBalanceOperationCompleted, userState);
        }
        
        /// <summary>
        /// As in the other handlers, the event is raised only when at least one handler is
        /// attached.
        /// </summary>
        private void OnAccountBalanceOperationCompleted(object arg) {
            if ((this.AccountBalanceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AccountBalanceCompletedEvent(this, new AccountBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// Shares its argument list with CreateChangeOrder except that effectiveDate is a string
        /// here, so the text goes to the server exactly as the caller formats it.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CreateChangeOrder2", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void CreateChangeOrder2(System.Guid accountID, int paymentMethod, int subscriptionPlan, string effectiveDate) {
            // There is no return value, so the result array is ignored. Success means only that no
            // exception was thrown.
            this.Invoke("CreateChangeOrder2", new object[] {
                        accountID,
                        paymentMethod,
                        subscriptionPlan,
                        effectiveDate});
        }
        
        /// <summary>
        /// Forwards null as the user state.
        /// </summary>
        public void CreateChangeOrder2Async(System.Guid accountID, int paymentMethod, int subscriptionPlan, string effectiveDate) {
            this.CreateChangeOrder2Async(accountID, paymentMethod, subscriptionPlan, effectiveDate, null);
        }
        
        /// <summary>
        /// The four arguments are boxed into the array in the same order as the synchronous call.
        /// The two int values travel as numbers with no check on their range.
        /// </summary>
        public void CreateChangeOrder2Async(System.Guid accountID, int paymentMethod, int subscriptionPlan, string effectiveDate, object userState) {
            if ((this.CreateChangeOrder2OperationCompleted == null)) {
                this.CreateChangeOrder2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnCreateChangeOrder2OperationCompleted);
            }
            this.InvokeAsync("CreateChangeOrder2", new object[] {
                        accountID,
                        paymentMethod,
                        subscriptionPlan,
                        effectiveDate}, this.CreateChangeOrder2OperationCompleted, userState);
        }
        
        /// <summary>
        /// A void operation has no typed result, so a plain AsyncCompletedEventArgs carries only
        /// the error, the cancel flag and the user state.
        /// </summary>
        private void OnCreateChangeOrder2OperationCompleted(object arg) {
            if ((this.CreateChangeOrder2CompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CreateChangeOrder2CompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The DateTime variant of the change-order call. XmlSerializer writes effectiveDate in its
        /// own date-time text format, so its Kind affects whether a time zone offset appears.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CreateChangeOrder", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void CreateChangeOrder(System.Guid accountID, int paymentMethod, int subscriptionPlan, System.DateTime effectiveDate) {
            // Nothing is returned. Failures arrive only as exceptions thrown from Invoke.
            this.Invoke("CreateChangeOrder", new object[] {
                        accountID,
                        paymentMethod,
                        subscriptionPlan,
                        effectiveDate});
        }
        
        /// <summary>
        /// Forwards null as the user state.
        /// </summary>
        public void CreateChangeOrderAsync(System.Guid accountID, int paymentMethod, int subscriptionPlan, System.DateTime effectiveDate) {
            this.CreateChangeOrderAsync(accountID, paymentMethod, subscriptionPlan, effectiveDate, null);
        }
        
        /// <summary>
        /// Keeps its own cached callback, separate from the string-date variant, so the two
        /// change-order calls raise separate completion events.
        /// </summary>
        public void CreateChangeOrderAsync(System.Guid accountID, int paymentMethod, int subscriptionPlan, System.DateTime effectiveDate, object userState) {
            if ((this.CreateChangeOrderOperationCompleted == null)) {
                this.CreateChangeOrderOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCreateChangeOrderOperationCompleted);
            }
            this.InvokeAsync("CreateChangeOrder", new object[] {
                        accountID,
                        paymentMethod,
                        subscriptionPlan,
                        effectiveDate}, this.CreateChangeOrderOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises CreateChangeOrderCompletedEvent with an AsyncCompletedEventArgs, because the
        /// operation has no result.
        /// </summary>
        private void OnCreateChangeOrderOperationCompleted(object arg) {
            if ((this.CreateChangeOrderCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CreateChangeOrderCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The amount is a decimal, so the value is serialized without binary floating-point
        /// rounding. An amount like 19.99 is sent as exactly 19.99.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/InsertInvoice", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void InsertInvoice(System.Guid accountID, decimal totalAmount, string description) {
            // Account, amount and description are sent in that order. A reordered array would be
            // serialized against the wrong parameters.
            this.Invoke("InsertInvoice", new object[] {
                        accountID,
                        totalAmount,
                        description});
        }
        
        /// <summary>
        /// Forwards null as the user state.
        /// </summary>
        public void InsertInvoiceAsync(System.Guid accountID, decimal totalAmount, string description) {
            this.InsertInvoiceAsync(accountID, totalAmount, description, null);
        }
        
        /// <summary>
        /// The description string may be null. It is sent as given, with no check on the client
        /// side.
        /// </summary>
        public void InsertInvoiceAsync(System.Guid accountID, decimal totalAmount, string description, object userState) {
            if ((this.InsertInvoiceOperationCompleted == null)) {
                this.InsertInvoiceOperationCompleted = new System.Threading.SendOrPostCallback(this.OnInsertInvoiceOperationCompleted);
            }
            this.InvokeAsync("InsertInvoice", new object[] {
                        accountID,
                        totalAmount,
                        description}, this.InsertInvoiceOperationCompleted, userState);
        }
        
        /// <summary>
        /// A void operation, so only the error, cancel and state details reach the subscriber.
        /// </summary>
        private void OnInsertInvoiceOperationCompleted(object arg) {
            if ((this.InsertInvoiceCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.InsertInvoiceCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The method name and SOAP action are CaptureExpressCheckoutPayment, but the response is
        /// deserialized as SetExpressCheckoutResponseType. Changing either type or name
        /// independently breaks the mapping.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CaptureExpressCheckoutPayment", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public SetExpressCheckoutResponseType CaptureExpressCheckoutPayment(decimal amount, string returnURL, string cancelURL, string orderDescription) {
            // Sends amount, return URL, cancel URL and order description. The two URL strings are
            // passed through unvalidated.
            object[] results = this.Invoke("CaptureExpressCheckoutPayment", new object[] {
                        amount,
                        returnURL,
                        cancelURL,
                        orderDescription});
            // A reference cast, so a missing response element yields null instead of an exception.
            return ((SetExpressCheckoutResponseType)(results[0]));
        }
        
        /// <summary>
        /// Forwards null as the user state.
        /// </summary>
        public void CaptureExpressCheckoutPaymentAsync(decimal amount, string returnURL, string cancelURL, string orderDescription) {
            this.CaptureExpressCheckoutPaymentAsync(amount, returnURL, cancelURL, orderDescription, null);
        }
        
        /// <summary>
        /// Starts the checkout call without blocking. The response object is delivered through
        /// CaptureExpressCheckoutPaymentCompletedEvent.
        /// </summary>
        public void CaptureExpressCheckoutPaymentAsync(decimal amount, string returnURL, string cancelURL, string orderDescription, object userState) {
            if ((this.CaptureExpressCheckoutPaymentOperationCompleted == null)) {
                this.CaptureExpressCheckoutPaymentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCaptureExpressCheckoutPaymentOperationCompleted);
            }
            this.InvokeAsync("CaptureExpressCheckoutPayment", new object[] {
                        amount,
                        returnURL,
                        cancelURL,
                        orderDescription}, this.CaptureExpressCheckoutPaymentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the results in CaptureExpressCheckoutPaymentCompletedEventArgs, so subscribers
        /// read the typed response from it.
        /// </summary>
        private void OnCaptureExpressCheckoutPaymentOperationCompleted(object arg) {
            if ((this.CaptureExpressCheckoutPaymentCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CaptureExpressCheckoutPaymentCompletedEvent(this, new CaptureExpressCheckoutPaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/GetExpressCheckoutDetails", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public GetExpressCheckoutDetailsResponseType GetExpressCheckoutDetails(string token) {
            object[] results = this.Invoke("GetExpressCheckoutDetails", new object[] {
                        token});
            // A null first element passes through the reference cast as null.
            return ((GetExpressCheckoutDetailsResponseType)(results[0]));
        }
        
        /// <summary>
        /// Forwards null as the user state.
        /// </summary>
        public void GetExpressCheckoutDetailsAsync(string token) {
            this.GetExpressCheckoutDetailsAsync(token, null);
        }
        
        /// <summary>
        /// Reuses the cached GetExpressCheckoutDetails delegate once it has been created.
        /// </summary>
        public void GetExpressCheckoutDetailsAsync(string token, object userState) {
            if ((this.GetExpressCheckoutDetailsOperationCompleted == null)) {
                this.GetExpressCheckoutDetailsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetExpressCheckoutDetailsOperationCompleted);
            }
            this.InvokeAsync("GetExpressCheckoutDetails", new object[] {
                        token}, this.GetExpressCheckoutDetailsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetExpressCheckoutDetailsCompletedEvent only when subscribed. Otherwise the
        /// details are dropped.
        /// </summary>
        private void OnGetExpressCheckoutDetailsOperationCompleted(object arg) {
            if ((this.GetExpressCheckoutDetailsCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetExpressCheckoutDetailsCompletedEvent(this, new GetExpressCheckoutDetailsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/DoExpressCheckoutPayment", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public DoExpressCheckoutPaymentResponseType DoExpressCheckoutPayment(string token, string payerID, decimal amount, string orderDescription) {
            object[] results = this.Invoke("DoExpressCheckoutPayment", new object[] {
                        token,
                        payerID,
                        amount,
                        orderDescription});
            // Returns the deserialized DoExpressCheckoutPaymentResponseType, or null if the
            // response element was empty.
            return ((DoExpressCheckoutPaymentResponseType)(results[0]));
        }
        
        /// <summary>
        /// Forwards null as the user state.
        /// </summary>
        public void DoExpressCheckoutPaymentAsync(string token, string payerID, decimal amount, string orderDescription) {
            this.DoExpressCheckoutPaymentAsync(token, payerID, amount, orderDescription, null);
        }
        
        /// <summary>
        /// The same argument order as the synchronous call, which is required because the arguments
        /// are matched by position.
        /// </summary>
        public void DoExpressCheckoutPaymentAsync(string token, string payerID, decimal amount, string orderDescription, object userState) {
            if ((this.DoExpressCheckoutPaymentOperationCompleted == null)) {
                this.DoExpressCheckoutPaymentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDoExpressCheckoutPaymentOperationCompleted);
            }
            this.InvokeAsync("DoExpressCheckoutPayment", new object[] {
                        token,
                        payerID,
                        amount,
                        orderDescription}, this.DoExpressCheckoutPaymentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the results in the typed DoExpressCheckoutPayment event args for subscribers.
        /// </summary>
        private void OnDoExpressCheckoutPaymentOperationCompleted(object arg) {
            if ((this.DoExpressCheckoutPaymentCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DoExpressCheckoutPaymentCompletedEvent(this, new DoExpressCheckoutPaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/CapturePayment", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public DoDirectPaymentResponseType CapturePayment(decimal amount, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, string ccStreet1, string ccCity, string ccState, string ccCountry, string orderDescription) {
            // The fourteen values are boxed in parameter order. Swapping two string fields, such
            // as first and last name, would compile but send each value under the wrong element
            // name.
            object[] results = this.Invoke("CapturePayment", new object[] {
                        amount,
                        ccNumber,
                        ccType,
                        ccFirstName,
                        ccLastName,
                        ccExpireMonth,
                        ccExpireYear,
                        ccCVV,
                        ccZipCode,
                        ccStreet1,
                        ccCity,
                        ccState,
                        ccCountry,
                        orderDescription});
            // The response is cast to DoDirectPaymentResponseType, and null passes through.
            return ((DoDirectPaymentResponseType)(results[0]));
        }
        
        /// <summary>
        /// Forwards every card field plus a null user state to the full overload.
        /// </summary>
        public void CapturePaymentAsync(decimal amount, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, string ccStreet1, string ccCity, string ccState, string ccCountry, string orderDescription) {
            this.CapturePaymentAsync(amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription, null);
        }
        
        /// <summary>
        /// The card fields ride in the argument array until InvokeAsync serializes them. The
        /// completion arrives through CapturePaymentCompletedEvent.
        /// </summary>
        public void CapturePaymentAsync(decimal amount, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, string ccStreet1, string ccCity, string ccState, string ccCountry, string orderDescription, object userState) {
            if ((this.CapturePaymentOperationCompleted == null)) {
                this.CapturePaymentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnCapturePaymentOperationCompleted);
            }
            this.InvokeAsync("CapturePayment", new object[] {
                        amount,
                        ccNumber,
                        ccType,
                        ccFirstName,
                        ccLastName,
                        ccExpireMonth,
                        ccExpireYear,
                        ccCVV,
                        ccZipCode,
                        ccStreet1,
                        ccCity,
                        ccState,
                        ccCountry,
                        orderDescription}, this.CapturePaymentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises CapturePaymentCompletedEvent with the typed response inside Results.
        /// </summary>
        private void OnCapturePaymentOperationCompleted(object arg) {
            if ((this.CapturePaymentCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.CapturePaymentCompletedEvent(this, new CapturePaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SubmitPayment", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool SubmitPayment(System.Guid accountID, decimal amount, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, string ccStreet1, string ccCity, string ccState, string ccCountry, string orderDescription) {
            object[] results = this.Invoke("SubmitPayment", new object[] {
                        accountID,
                        amount,
                        ccNumber,
                        ccType,
                        ccFirstName,
                        ccLastName,
                        ccExpireMonth,
                        ccExpireYear,
                        ccCVV,
                        ccZipCode,
                        ccStreet1,
                        ccCity,
                        ccState,
                        ccCountry,
                        orderDescription});
            // Unboxing to bool throws if no value came back, because null cannot be cast to a
            // value type.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Forwards the fifteen arguments and a null user state.
        /// </summary>
        public void SubmitPaymentAsync(System.Guid accountID, decimal amount, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, string ccStreet1, string ccCity, string ccState, string ccCountry, string orderDescription) {
            this.SubmitPaymentAsync(accountID, amount, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, ccStreet1, ccCity, ccState, ccCountry, orderDescription, null);
        }
        
        /// <summary>
        /// Builds the same fifteen-element array as the synchronous call, in the same order.
        /// </summary>
        public void SubmitPaymentAsync(System.Guid accountID, decimal amount, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, string ccStreet1, string ccCity, string ccState, string ccCountry, string orderDescription, object userState) {
            if ((this.SubmitPaymentOperationCompleted == null)) {
                this.SubmitPaymentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSubmitPaymentOperationCompleted);
            }
            this.InvokeAsync("SubmitPayment", new object[] {
                        accountID,
                        amount,
                        ccNumber,
                        ccType,
                        ccFirstName,
                        ccLastName,
                        ccExpireMonth,
                        ccExpireYear,
                        ccCVV,
                        ccZipCode,
                        ccStreet1,
                        ccCity,
                        ccState,
                        ccCountry,
                        orderDescription}, this.SubmitPaymentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises SubmitPaymentCompletedEvent. Subscribers read the bool from the typed args.
        /// </summary>
        private void OnSubmitPaymentOperationCompleted(object arg) {
            if ((this.SubmitPaymentCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SubmitPaymentCompletedEvent(this, new SubmitPaymentCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SubmitPayment_PayPal", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool SubmitPayment_PayPal(string token, string payerID, System.Guid accountID, decimal amount, string orderDescription) {
            object[] results = this.Invoke("SubmitPayment_PayPal", new object[] {
                        token,
                        payerID,
                        accountID,
                        amount,
                        orderDescription});
            // The bool is unboxed, so a missing value throws instead of reading as false.
            return ((bool)(results[0]));
        }
        
        /// <summary>
        /// Forwards null as the user state.
        /// </summary>
        public void SubmitPayment_PayPalAsync(string token, string payerID, System.Guid accountID, decimal amount, string orderDescription) {
            this.SubmitPayment_PayPalAsync(token, payerID, accountID, amount, orderDescription, null);
        }
        
        /// <summary>
        /// Keeps the same token, payer, account order as the synchronous call.
        /// </summary>
        public void SubmitPayment_PayPalAsync(string token, string payerID, System.Guid accountID, decimal amount, string orderDescription, object userState) {
            if ((this.SubmitPayment_PayPalOperationCompleted == null)) {
                this.SubmitPayment_PayPalOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSubmitPayment_PayPalOperationCompleted);
            }
            this.InvokeAsync("SubmitPayment_PayPal", new object[] {
                        token,
                        payerID,
                        accountID,
                        amount,
                        orderDescription}, this.SubmitPayment_PayPalOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the bool result in SubmitPayment_PayPalCompletedEventArgs.
        /// </summary>
        private void OnSubmitPayment_PayPalOperationCompleted(object arg) {
            if ((this.SubmitPayment_PayPalCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SubmitPayment_PayPalCompletedEvent(this, new SubmitPayment_PayPalCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/SaveCCInformation", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SaveCCInformation(System.Guid accountID, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, bool autoPay, string ccStreet1, string ccCity, string ccState, string ccCountry) {
            // Fourteen values in declared order, with autoPay in tenth place. Moving it would
            // shift the address fields onto the wrong parameters.
            this.Invoke("SaveCCInformation", new object[] {
                        accountID,
                        ccNumber,
                        ccType,
                        ccFirstName,
                        ccLastName,
                        ccExpireMonth,
                        ccExpireYear,
                        ccCVV,
                        ccZipCode,
                        autoPay,
                        ccStreet1,
                        ccCity,
                        ccState,
                        ccCountry});
        }
        
        /// <summary>
        /// Forwards every field and a null user state.
        /// </summary>
        public void SaveCCInformationAsync(System.Guid accountID, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, bool autoPay, string ccStreet1, string ccCity, string ccState, string ccCountry) {
            this.SaveCCInformationAsync(accountID, ccNumber, ccType, ccFirstName, ccLastName, ccExpireMonth, ccExpireYear, ccCVV, ccZipCode, autoPay, ccStreet1, ccCity, ccState, ccCountry, null);
        }
        
        /// <summary>
        /// Same order as the synchronous call, with autoPay after the zip code.
        /// </summary>
        public void SaveCCInformationAsync(System.Guid accountID, string ccNumber, string ccType, string ccFirstName, string ccLastName, int ccExpireMonth, int ccExpireYear, string ccCVV, string ccZipCode, bool autoPay, string ccStreet1, string ccCity, string ccState, string ccCountry, object userState) {
            if ((this.SaveCCInformationOperationCompleted == null)) {
                this.SaveCCInformationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSaveCCInformationOperationCompleted);
            }
            this.InvokeAsync("SaveCCInformation", new object[] {
                        accountID,
                        ccNumber,
                        ccType,
                        ccFirstName,
                        ccLastName,
                        ccExpireMonth,
                        ccExpireYear,
                        ccCVV,
                        ccZipCode,
                        autoPay,
                        ccStreet1,
                        ccCity,
                        ccState,
                        ccCountry}, this.SaveCCInformationOperationCompleted, userState);
        }
        
        /// <summary>
        /// A void operation, so AsyncCompletedEventArgs reports only the error, cancellation and
        /// user state.
        /// </summary>
        private void OnSaveCCInformationOperationCompleted(object arg) {
            if ((this.SaveCCInformationCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SaveCCInformationCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://dratelor.com/dalrabex/webservices/DemoRegistrationKeyValid", RequestNamespace="http://dratelor.com/dalrabex/webservices/", ResponseNamespace="http://dratelor.com/dalrabex/webservices/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int DemoRegistrationKeyValid(string registrationKey, int fromProgram) {
            object[] results = this.Invoke("DemoRegistrationKeyValid", new object[] {
                        registrationKey,
                        fromProgram});
            // Unboxing to int throws if the response carried no value.
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Forwards a null user state to the overload that takes a userState argument.
        /// </summary>
        public void DemoRegistrationKeyValidAsync(string registrationKey, int fromProgram) {
            this.DemoRegistrationKeyValidAsync(registrationKey, fromProgram, null);
        }
    }
}

#pragma warning restore 1591
