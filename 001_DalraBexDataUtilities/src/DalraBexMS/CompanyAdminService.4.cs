/*
 * Exposes the operations of a remote SOAP company-administration service as client methods: order
 * signatures, report templates, API keys, geocoding failure records, client diagnostics and error
 * log entries. Each operation has a blocking method that passes its arguments to Invoke and casts
 * the first result, plus a pair of Async methods that start the same call through InvokeAsync and
 * return at once. The Async path creates one SendOrPostCallback per operation on first use and
 * reuses it afterwards. When the reply arrives, that callback wraps the raw
 * InvokeCompletedEventArgs in typed event arguments and raises the operation's completion event.
 * Nothing here orders calls between operations; each call stands alone.
 */
namespace DalraBex.DataUtilities.DalraBexMS {
    using System.Web.Services;
    using System.ComponentModel;
    using System.Web.Services.Protocols;
    using System;
    using System.Xml.Serialization;
    using System.Data;

    public partial class CompanyAdminService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Subscribers to these events are notified when the matching Async call finishes; raising
        /// an event requires at least one handler attached.
        /// </summary>
        public event GetAccountActivityCompletedEventHandler GetAccountActivityCompleted;
        public event Get12MonthsAccountActivityCompletedEventHandler Get12MonthsAccountActivityCompleted;
        public event AccountSubscriptionLevelCompletedEventHandler AccountSubscriptionLevelCompleted;
        public event GetInvoiceNumberCompletedEventHandler GetInvoiceNumberCompleted;
        public event SetInvoiceNumberCompletedEventHandler SetInvoiceNumberCompleted;
        public event GetOrderFileListCompletedEventHandler GetOrderFileListCompleted;
        public event GetOrderFileCompletedEventHandler GetOrderFileCompleted;
        public event SetOrderFileCompletedEventHandler SetOrderFileCompleted;
        public event DeleteOrderFileCompletedEventHandler DeleteOrderFileCompleted;
        /// <summary>
        /// The attribute binds the method to its SOAP action and namespaces; with Literal use and
        /// Wrapped style, the parameters travel as child elements named after the C# parameters, so
        /// renaming a parameter changes the message the server receives.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetOrderSignatures", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public byte[][] GetOrderSignatures(System.Guid orderID) {
            // Invoke finds this method by the name string, serializes the array elements in
            // parameter order and blocks until the reply; a server fault surfaces as a thrown
            // SoapException rather than a result, so the array order must match the parameter list
            // exactly.
            object[] results = this.Invoke("GetOrderSignatures", new object[] {
                        orderID});
            // The first result slot holds the deserialized return value; the cast assumes an array
            // of byte arrays, each inner array carrying one signature's bytes.
            return ((byte[][])(results[0]));
        }

        /// <summary>
        /// Forwards with a null userState, so a handler cannot use the state to tell this call
        /// apart from others still pending.
        /// </summary>
        public void GetOrderSignaturesAsync(System.Guid orderID) {
            this.GetOrderSignaturesAsync(orderID, null);
        }

        /// <summary>
        /// Starts the request without blocking; userState is handed back unchanged in the
        /// completion event so a caller can match replies to requests.
        /// </summary>
        public void GetOrderSignaturesAsync(System.Guid orderID, object userState) {
            // The callback delegate is built only on the first Async call and reused for later
            // ones, which avoids allocating a new delegate per request.
            if ((this.GetOrderSignaturesOperationCompleted == null)) {
                this.GetOrderSignaturesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetOrderSignaturesOperationCompleted);
            }
            // InvokeAsync returns immediately and later runs the stored callback with an
            // InvokeCompletedEventArgs holding Results, Error, Cancelled and the userState.
            this.InvokeAsync("GetOrderSignatures", new object[] {
                        orderID}, this.GetOrderSignaturesOperationCompleted, userState);
        }

        /// <summary>
        /// Runs when an asynchronous GetOrderSignatures reply, fault or cancellation arrives.
        /// </summary>
        private void OnGetOrderSignaturesOperationCompleted(object arg) {
            // With no handler attached, the outcome, including any Error, is dropped silently.
            if ((this.GetOrderSignaturesCompletedEvent != null)) {
                // The cast relies on InvokeAsync always passing an InvokeCompletedEventArgs to
                // this callback.
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error and Cancelled are copied into the typed arguments so the handler
                // reads the signatures from them instead of from a return value.
                this.GetOrderSignaturesCompletedEvent(this, new GetOrderSignaturesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Same binding pattern as the other operations; the action and namespace strings must
        /// match the server's contract for the call to be accepted.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateOrderSignature", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool UpdateOrderSignature(System.Guid orderID, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] contents, bool isCollection) {
            // Argument order orderID, contents, isCollection must match the parameter order above.
            object[] results = this.Invoke("UpdateOrderSignature", new object[] {
                        orderID,
                        contents,
                        isCollection});
            // Unboxes the boolean reply from the first result slot.
            return ((bool)(results[0]));
        }

        public void UpdateOrderSignatureAsync(System.Guid orderID, byte[] contents, bool isCollection) {
            this.UpdateOrderSignatureAsync(orderID, contents, isCollection, null);
        }

        /// <summary>
        /// Mirrors the blocking call's argument order and adds userState for matching the
        /// completion event to this request.
        /// </summary>
        public void UpdateOrderSignatureAsync(System.Guid orderID, byte[] contents, bool isCollection, object userState) {
            if ((this.UpdateOrderSignatureOperationCompleted == null)) {
                this.UpdateOrderSignatureOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateOrderSignatureOperationCompleted);
            }
            // The three arguments are sent in the same order as in the blocking call.
            this.InvokeAsync("UpdateOrderSignature", new object[] {
                        orderID,
                        contents,
                        isCollection}, this.UpdateOrderSignatureOperationCompleted, userState);
        }

        /// <summary>
        /// Reports the outcome through typed arguments so the handler can read the boolean result.
        /// </summary>
        private void OnUpdateOrderSignatureOperationCompleted(object arg) {
            if ((this.UpdateOrderSignatureCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateOrderSignatureCompletedEvent(this, new UpdateOrderSignatureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// ReportType, Name and Contents keep their capitalization on the wire because of the
        /// Wrapped style, so their spelling forms part of the contract.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SetReportTemplate", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SetReportTemplate(int ReportType, string Name, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] Contents, int version) {
            // The result array is ignored because the operation returns nothing, yet the call
            // still blocks until the reply and throws on a fault.
            this.Invoke("SetReportTemplate", new object[] {
                        ReportType,
                        Name,
                        Contents,
                        version});
        }

        public void SetReportTemplateAsync(int ReportType, string Name, byte[] Contents, int version) {
            this.SetReportTemplateAsync(ReportType, Name, Contents, version, null);
        }

        /// <summary>
        /// Four arguments plus userState; the same lazy callback setup as the other operations.
        /// </summary>
        public void SetReportTemplateAsync(int ReportType, string Name, byte[] Contents, int version, object userState) {
            if ((this.SetReportTemplateOperationCompleted == null)) {
                this.SetReportTemplateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSetReportTemplateOperationCompleted);
            }
            this.InvokeAsync("SetReportTemplate", new object[] {
                        ReportType,
                        Name,
                        Contents,
                        version}, this.SetReportTemplateOperationCompleted, userState);
        }

        /// <summary>
        /// Handles completion of an asynchronous SetReportTemplate call.
        /// </summary>
        private void OnSetReportTemplateOperationCompleted(object arg) {
            if ((this.SetReportTemplateCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // A void operation has no Results, so the plain AsyncCompletedEventArgs carries
                // only error, cancellation and state.
                this.SetReportTemplateCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Takes no arguments, so the wrapped request element has no children.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetAPIKeys", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet GetAPIKeys() {
            // An empty array, not null, is passed to stand for no parameters.
            object[] results = this.Invoke("GetAPIKeys", new object[0]);
            // The reply is deserialized into a DataSet, tables and data included, and cast from
            // the first result slot.
            return ((System.Data.DataSet)(results[0]));
        }

        public void GetAPIKeysAsync() {
            this.GetAPIKeysAsync(null);
        }

        /// <summary>
        /// The Async form takes only userState because the operation has no inputs.
        /// </summary>
        public void GetAPIKeysAsync(object userState) {
            if ((this.GetAPIKeysOperationCompleted == null)) {
                this.GetAPIKeysOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAPIKeysOperationCompleted);
            }
            // Passes an empty argument array just as the blocking call does.
            this.InvokeAsync("GetAPIKeys", new object[0], this.GetAPIKeysOperationCompleted, userState);
        }

        /// <summary>
        /// Raises the completion event with typed arguments carrying the returned DataSet.
        /// </summary>
        private void OnGetAPIKeysOperationCompleted(object arg) {
            if ((this.GetAPIKeysCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetAPIKeysCompletedEvent(this, new GetAPIKeysCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Five values go to the server in this order; the key and permissions travel as plain
        /// string elements in the SOAP body.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateAPIKey", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void UpdateAPIKey(System.Guid ID, string Name, string APIKey, bool Active, string Permissions) {
            // Element order follows the parameter list; reordering the array would send values
            // under the wrong element names.
            this.Invoke("UpdateAPIKey", new object[] {
                        ID,
                        Name,
                        APIKey,
                        Active,
                        Permissions});
        }

        public void UpdateAPIKeyAsync(System.Guid ID, string Name, string APIKey, bool Active, string Permissions) {
            this.UpdateAPIKeyAsync(ID, Name, APIKey, Active, Permissions, null);
        }

        /// <summary>
        /// The userState overload holds the shared callback setup; the five-argument overload
        /// forwards to it with null.
        /// </summary>
        public void UpdateAPIKeyAsync(System.Guid ID, string Name, string APIKey, bool Active, string Permissions, object userState) {
            if ((this.UpdateAPIKeyOperationCompleted == null)) {
                this.UpdateAPIKeyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateAPIKeyOperationCompleted);
            }
            this.InvokeAsync("UpdateAPIKey", new object[] {
                        ID,
                        Name,
                        APIKey,
                        Active,
                        Permissions}, this.UpdateAPIKeyOperationCompleted, userState);
        }

        /// <summary>
        /// Void operation, so the event carries only error, cancellation and state.
        /// </summary>
        private void OnUpdateAPIKeyOperationCompleted(object arg) {
            if ((this.UpdateAPIKeyCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.UpdateAPIKeyCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// Takes a single Guid that identifies the key to delete.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/DeleteAPIKey", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void DeleteAPIKey(System.Guid ID) {
            this.Invoke("DeleteAPIKey", new object[] {
                        ID});
        }

        public void DeleteAPIKeyAsync(System.Guid ID) {
            this.DeleteAPIKeyAsync(ID, null);
        }

        /// <summary>
        /// Starts the delete without blocking; completion comes through the event below.
        /// </summary>
        public void DeleteAPIKeyAsync(System.Guid ID, object userState) {
            if ((this.DeleteAPIKeyOperationCompleted == null)) {
                this.DeleteAPIKeyOperationCompleted = new System.Threading.SendOrPostCallback(this.OnDeleteAPIKeyOperationCompleted);
            }
            this.InvokeAsync("DeleteAPIKey", new object[] {
                        ID}, this.DeleteAPIKeyOperationCompleted, userState);
        }

        /// <summary>
        /// Handles completion of an asynchronous DeleteAPIKey call.
        /// </summary>
        private void OnDeleteAPIKeyOperationCompleted(object arg) {
            if ((this.DeleteAPIKeyCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.DeleteAPIKeyCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }

        /// <summary>
        /// The action string is split across two literals joined by +; both halves form a single
        /// action, so an edit must keep them together.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/AddressLoggedAsGeocodingFailur" +
            "e", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool AddressLoggedAsGeocodingFailure(string address) {
            // Sends the address string as the single argument and blocks for the boolean reply.
            object[] results = this.Invoke("AddressLoggedAsGeocodingFailure", new object[] {
                        address});
            // Unboxes the service's boolean answer for this address.
            return ((bool)(results[0]));
        }
        
        public void AddressLoggedAsGeocodingFailureAsync(string address) {
            this.AddressLoggedAsGeocodingFailureAsync(address, null);
        }
        
        /// <summary>
        /// The callback delegate is built on first use and reused for later calls.
        /// </summary>
        public void AddressLoggedAsGeocodingFailureAsync(string address, object userState) {
            if ((this.AddressLoggedAsGeocodingFailureOperationCompleted == null)) {
                this.AddressLoggedAsGeocodingFailureOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddressLoggedAsGeocodingFailureOperationCompleted);
            }
            this.InvokeAsync("AddressLoggedAsGeocodingFailure", new object[] {
                        address}, this.AddressLoggedAsGeocodingFailureOperationCompleted, userState);
        }
        
        /// <summary>
        /// Passes the raw Results through so the handler can read the boolean.
        /// </summary>
        private void OnAddressLoggedAsGeocodingFailureOperationCompleted(object arg) {
            if ((this.AddressLoggedAsGeocodingFailureCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddressLoggedAsGeocodingFailureCompletedEvent(this, new AddressLoggedAsGeocodingFailureCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// geocodingService is sent as a plain int; its values are not defined in this class.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/AddGeocodingFailure", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void AddGeocodingFailure(string address, int geocodingService) {
            // Arguments go in order address, geocodingService; nothing comes back.
            this.Invoke("AddGeocodingFailure", new object[] {
                        address,
                        geocodingService});
        }
        
        public void AddGeocodingFailureAsync(string address, int geocodingService) {
            this.AddGeocodingFailureAsync(address, geocodingService, null);
        }
        
        /// <summary>
        /// Same lazy callback pattern, with a void completion.
        /// </summary>
        public void AddGeocodingFailureAsync(string address, int geocodingService, object userState) {
            if ((this.AddGeocodingFailureOperationCompleted == null)) {
                this.AddGeocodingFailureOperationCompleted = new System.Threading.SendOrPostCallback(this.OnAddGeocodingFailureOperationCompleted);
            }
            this.InvokeAsync("AddGeocodingFailure", new object[] {
                        address,
                        geocodingService}, this.AddGeocodingFailureOperationCompleted, userState);
        }
        
        /// <summary>
        /// Void operation, so the event carries no result.
        /// </summary>
        private void OnAddGeocodingFailureOperationCompleted(object arg) {
            if ((this.AddGeocodingFailureCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.AddGeocodingFailureCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The diagnostics package is sent as base64 text alongside the user's Guid.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SubmitClientDiagnostics", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SubmitClientDiagnostics(System.Guid userID, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] diagnosticsPackage) {
            // Blocks until the server acknowledges the upload or throws on a fault.
            this.Invoke("SubmitClientDiagnostics", new object[] {
                        userID,
                        diagnosticsPackage});
        }

        public void SubmitClientDiagnosticsAsync(System.Guid userID, byte[] diagnosticsPackage) {
            this.SubmitClientDiagnosticsAsync(userID, diagnosticsPackage, null);
        }

        /// <summary>
        /// Starts the upload without blocking; a large package still goes as a single request.
        /// </summary>
        public void SubmitClientDiagnosticsAsync(System.Guid userID, byte[] diagnosticsPackage, object userState) {
            if ((this.SubmitClientDiagnosticsOperationCompleted == null)) {
                this.SubmitClientDiagnosticsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSubmitClientDiagnosticsOperationCompleted);
            }
            this.InvokeAsync("SubmitClientDiagnostics", new object[] {
                        userID,
                        diagnosticsPackage}, this.SubmitClientDiagnosticsOperationCompleted, userState);
        }

        /// <summary>
        /// Handles completion of an asynchronous SubmitClientDiagnostics call with no result.
        /// </summary>
        private void OnSubmitClientDiagnosticsOperationCompleted(object arg) {
            if ((this.SubmitClientDiagnosticsCompletedEvent != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs invokeArgs = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.SubmitClientDiagnosticsCompletedEvent(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
		/// <summary>
		/// Five string parameters, including a stack trace and a version string, all sent as text
		/// elements.
		/// </summary>
		[System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ErrorLogEntry", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
		public void ErrorLogEntry(string Name, string ErrorType, string ErrorMessage, string ErrorStack, string VersionNo) {
			// Values are serialized in the listed order; nothing is returned.
			this.Invoke("ErrorLogEntry", new object[] {
						Name,
						ErrorType,
						ErrorMessage,
						ErrorStack,
						VersionNo});
		}

		/// <summary>
		/// Forwards to the overload that takes userState, passing null.
		/// </summary>
		public void ErrorLogEntryAsync(string Name, string ErrorType, string ErrorMessage, string ErrorStack, string VersionNo) {
			this.ErrorLogEntryAsync(Name, ErrorType, ErrorMessage, ErrorStack, VersionNo, null);
		}
	}
}
