/*
 * Client-side SOAP proxy methods that forward calls to a remote company admin web service and hand
 * the decoded replies back to callers. Each remote operation has three parts: a blocking method
 * that calls Invoke and casts the first reply element, a pair of Async overloads that start
 * InvokeAsync with a lazily created callback delegate, and a private completion handler that wraps
 * the raw InvokeCompletedEventArgs into a typed event. The base SoapHttpClientProtocol serializes
 * the parameters, sends the request, and parses the reply. The delegate fields and Completed
 * events are shared per operation by every call made on the same proxy instance.
 */
namespace DalraBex.DataUtilities.DalraBexMS {
    using System.Data;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;


    public partial class CompanyAdminService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Completion callback for the MarkCycleAsBilled async call. Its companion Async method
        /// stores this callback in MarkCycleAsBilledOperationCompleted and passes it to
        /// InvokeAsync, so this runs once per started call.
        /// </summary>
        private void OnMarkCycleAsBilledOperationCompleted(object arg) {
            // With no subscriber the outcome is dropped silently, and that includes any exception
            // raised during the call. A fire-and-forget caller therefore never learns that the
            // call failed.
            if ((this.MarkCycleAsBilledCompleted != null)) {
                // InvokeAsync always posts an InvokeCompletedEventArgs, so this cast holds for
                // every callback that comes from the base class.
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // A plain AsyncCompletedEventArgs is raised here with no Results, because this
                // operation returns nothing; subscribers get only the error, cancellation flag and
                // user state.
                this.MarkCycleAsBilledCompleted(this, new System.ComponentModel.AsyncCompletedEventArgs(e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Literal use with Wrapped parameters puts the arguments inside one element named after
        /// the operation, in RequestNamespace. Renaming a C# parameter changes its element name on
        /// the wire, and the server then no longer recognises it.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDriverPositionHistory", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public Position[] GetDriverPositionHistory(System.Guid userID, System.DateTime startDate, System.DateTime endDate) {
            // Invoke finds this method's metadata by the name string and serializes the array
            // positionally. The string must match the method name exactly, and the array must
            // follow the parameter order (userID, startDate, endDate).
            object[] results = this.Invoke("GetDriverPositionHistory", new object[] {
                        userID,
                        startDate,
                        endDate});
            // The reply body is deserialized into results, and the return value is slot 0. A reply
            // element of a different type throws InvalidCastException here.
            return ((Position[])(results[0]));
        }
        
        /// <summary>
        /// Convenience overload that passes a null userState. The completed event then carries null
        /// as its UserState, so concurrent calls started this way cannot be told apart by state.
        /// </summary>
        public void GetDriverPositionHistoryAsync(System.Guid userID, System.DateTime startDate, System.DateTime endDate) {
            this.GetDriverPositionHistoryAsync(userID, startDate, endDate, null);
        }
        
        /// <summary>
        /// Returns as soon as the request is queued. The result arrives later through
        /// GetDriverPositionHistoryCompleted, and errors arrive in its Error property rather than
        /// being thrown here.
        /// </summary>
        public void GetDriverPositionHistoryAsync(System.Guid userID, System.DateTime startDate, System.DateTime endDate, object userState) {
            // The callback delegate is built on first use and then reused for every later call on
            // this proxy instance, so one allocation serves all calls.
            if ((this.GetDriverPositionHistoryOperationCompleted == null)) {
                this.GetDriverPositionHistoryOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDriverPositionHistoryOperationCompleted);
            }
            // userState is handed back unchanged in the completed event args. Callers with several
            // calls in flight can use distinct state objects to match each completion to its
            // request.
            this.InvokeAsync("GetDriverPositionHistory", new object[] {
                        userID,
                        startDate,
                        endDate}, this.GetDriverPositionHistoryOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs on the synchronization context captured when the async call started, for example
        /// the UI thread of a forms app, so handlers may touch controls directly in that case.
        /// </summary>
        private void OnGetDriverPositionHistoryOperationCompleted(object arg) {
            // Reading the event and invoking it are separate steps. If the last handler is removed
            // on another thread between them, the invoke sees null.
            if ((this.GetDriverPositionHistoryCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // e.Results is passed through whole; the typed args class is expected to read the
                // Position array from slot 0, matching the synchronous path.
                this.GetDriverPositionHistoryCompleted(this, new GetDriverPositionHistoryCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Same wrapped literal binding as the other operations; the wire element for the argument
        /// is named ID, after the C# parameter.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDriver", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet GetDriver(string ID) {
            // A single string argument is sent. A null ID is passed to the serializer as-is, and
            // this method does no validation before sending.
            object[] results = this.Invoke("GetDriver", new object[] {
                        ID});
            // The reply is read back as an ADO.NET DataSet; its tables and schema come from the
            // server response, not from anything defined in this class.
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <summary>
        /// Null userState overload; the completion is reported through GetDriverCompleted like the
        /// stateful version.
        /// </summary>
        public void GetDriverAsync(string ID) {
            this.GetDriverAsync(ID, null);
        }
        
        /// <summary>
        /// Shares GetDriverOperationCompleted with every other GetDriver async call on this
        /// instance, so completions for all of them reach the same event.
        /// </summary>
        public void GetDriverAsync(string ID, object userState) {
            if ((this.GetDriverOperationCompleted == null)) {
                this.GetDriverOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDriverOperationCompleted);
            }
            // The argument array layout must mirror the synchronous GetDriver call, since both go
            // through the same method metadata.
            this.InvokeAsync("GetDriver", new object[] {
                        ID}, this.GetDriverOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the raw completion into GetDriverCompletedEventArgs so subscribers can read the
        /// DataSet without casting the object array themselves.
        /// </summary>
        private void OnGetDriverOperationCompleted(object arg) {
            if ((this.GetDriverCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Error, Cancelled and UserState are copied across unchanged from the base class
                // args.
                this.GetDriverCompleted(this, new GetDriverCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Operation with one string parameter ID and a string reply; the SOAP action and
        /// namespaces follow the same pattern as the rest of the service.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDriverName", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GetDriverName(string ID) {
            object[] results = this.Invoke("GetDriverName", new object[] {
                        ID});
            // A reference-type cast, so a reply with no value yields null instead of throwing;
            // callers should be ready for a null name.
            return ((string)(results[0]));
        }
        
        public void GetDriverNameAsync(string ID) {
            this.GetDriverNameAsync(ID, null);
        }
        
        /// <summary>
        /// Queues the request without blocking. The delegate field is filled lazily on the first
        /// call, the same way as every other operation here.
        /// </summary>
        public void GetDriverNameAsync(string ID, object userState) {
            if ((this.GetDriverNameOperationCompleted == null)) {
                this.GetDriverNameOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDriverNameOperationCompleted);
            }
            // The operation name string must equal the synchronous method name, or the base class
            // cannot find the serialization metadata.
            this.InvokeAsync("GetDriverName", new object[] {
                        ID}, this.GetDriverNameOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetDriverNameCompleted on the captured context, only when a handler is attached.
        /// </summary>
        private void OnGetDriverNameOperationCompleted(object arg) {
            if ((this.GetDriverNameCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDriverNameCompleted(this, new GetDriverNameCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Takes a date range of two DateTime values. XmlSerializer writes each one according to
        /// its Kind, so local, UTC and unspecified values appear differently on the wire.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetNotificationLog", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet GetNotificationLog(System.DateTime startDate, System.DateTime endDate) {
            // startDate goes before endDate in the array. Swapping them here would silently send
            // the range backwards, because binding is positional.
            object[] results = this.Invoke("GetNotificationLog", new object[] {
                        startDate,
                        endDate});
            // The log comes back as a DataSet; an empty range simply yields whatever the server
            // returns for it, and this method adds no checks.
            return ((System.Data.DataSet)(results[0]));
        }
        
        public void GetNotificationLogAsync(System.DateTime startDate, System.DateTime endDate) {
            this.GetNotificationLogAsync(startDate, endDate, null);
        }
        
        /// <summary>
        /// Async form of the date-range query; the result is delivered through
        /// GetNotificationLogCompleted.
        /// </summary>
        public void GetNotificationLogAsync(System.DateTime startDate, System.DateTime endDate, object userState) {
            if ((this.GetNotificationLogOperationCompleted == null)) {
                this.GetNotificationLogOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetNotificationLogOperationCompleted);
            }
            // The same two-element array as the synchronous call, plus the shared completion
            // delegate and the caller's state.
            this.InvokeAsync("GetNotificationLog", new object[] {
                        startDate,
                        endDate}, this.GetNotificationLogOperationCompleted, userState);
        }
        
        /// <summary>
        /// Converts the base completion args into GetNotificationLogCompletedEventArgs for
        /// subscribers.
        /// </summary>
        private void OnGetNotificationLogOperationCompleted(object arg) {
            if ((this.GetNotificationLogCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetNotificationLogCompleted(this, new GetNotificationLogCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Single-argument lookup; the element on the wire is named DestinationID after the
        /// parameter.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetDestination", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet GetDestination(string DestinationID) {
            // The DestinationID string is forwarded untouched, and any format rules are left to
            // the server.
            object[] results = this.Invoke("GetDestination", new object[] {
                        DestinationID});
            // The reply is cast to DataSet from slot 0 of the deserialized results.
            return ((System.Data.DataSet)(results[0]));
        }
        
        public void GetDestinationAsync(string DestinationID) {
            this.GetDestinationAsync(DestinationID, null);
        }
        
        /// <summary>
        /// The delegate for GetDestination completions is created on first use, then reused.
        /// </summary>
        public void GetDestinationAsync(string DestinationID, object userState) {
            if ((this.GetDestinationOperationCompleted == null)) {
                this.GetDestinationOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetDestinationOperationCompleted);
            }
            this.InvokeAsync("GetDestination", new object[] {
                        DestinationID}, this.GetDestinationOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the outcome of a GetDestination async call to GetDestinationCompleted
        /// subscribers.
        /// </summary>
        private void OnGetDestinationOperationCompleted(object arg) {
            if ((this.GetDestinationCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetDestinationCompleted(this, new GetDestinationCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Takes no arguments, so the request body holds only the empty wrapper element for the
        /// operation.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleDeliveries", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int ScheduleDeliveries() {
            // An empty argument array is required here; passing null instead of an empty array is
            // not what the base class is given anywhere in this proxy.
            object[] results = this.Invoke("ScheduleDeliveries", new object[] {
                    });
            // Unboxing cast: the reply must deserialize to a boxed int, otherwise
            // InvalidCastException is thrown, and a null slot throws NullReferenceException.
            return ((int)(results[0]));
        }
        
        public void ScheduleDeliveriesAsync() {
            this.ScheduleDeliveriesAsync(null);
        }
        
        /// <summary>
        /// Parameterless async start; only the optional state object travels with the call.
        /// </summary>
        public void ScheduleDeliveriesAsync(object userState) {
            if ((this.ScheduleDeliveriesOperationCompleted == null)) {
                this.ScheduleDeliveriesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnScheduleDeliveriesOperationCompleted);
            }
            // new object[0] is the async equivalent of the empty array used by the synchronous
            // call; both produce the same request body.
            this.InvokeAsync("ScheduleDeliveries", new object[0], this.ScheduleDeliveriesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Delivers the int result, wrapped in ScheduleDeliveriesCompletedEventArgs, to
        /// subscribers.
        /// </summary>
        private void OnScheduleDeliveriesOperationCompleted(object arg) {
            if ((this.ScheduleDeliveriesCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ScheduleDeliveriesCompleted(this, new ScheduleDeliveriesCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Takes one Guid. XmlSerializer writes a Guid as its standard hyphenated text form, and
        /// Guid.Empty is sent like any other value.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleRouteStop", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool ScheduleRouteStop(System.Guid RouteStopID) {
            object[] results = this.Invoke("ScheduleRouteStop", new object[] {
                        RouteStopID});
            // Boolean reply unboxed from slot 0; a false here comes straight from the server, and
            // this method does not interpret it further.
            return ((bool)(results[0]));
        }
        
        public void ScheduleRouteStopAsync(System.Guid RouteStopID) {
            this.ScheduleRouteStopAsync(RouteStopID, null);
        }
        
        /// <summary>
        /// Async start for ScheduleRouteStop; the state object comes back in the completed args.
        /// </summary>
        public void ScheduleRouteStopAsync(System.Guid RouteStopID, object userState) {
            if ((this.ScheduleRouteStopOperationCompleted == null)) {
                this.ScheduleRouteStopOperationCompleted = new System.Threading.SendOrPostCallback(this.OnScheduleRouteStopOperationCompleted);
            }
            this.InvokeAsync("ScheduleRouteStop", new object[] {
                        RouteStopID}, this.ScheduleRouteStopOperationCompleted, userState);
        }
        
        /// <summary>
        /// Typed completion for ScheduleRouteStop; not invoked at all when no handler is attached.
        /// </summary>
        private void OnScheduleRouteStopOperationCompleted(object arg) {
            if ((this.ScheduleRouteStopCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ScheduleRouteStopCompleted(this, new ScheduleRouteStopCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Another parameterless operation; the reply is a count-like int unboxed from the results.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleAllRouteStops", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int ScheduleAllRouteStops() {
            object[] results = this.Invoke("ScheduleAllRouteStops", new object[] {
                    });
            // The same unboxing rule as ScheduleDeliveries applies: a value of any type other than
            // int throws here.
            return ((int)(results[0]));
        }
        
        public void ScheduleAllRouteStopsAsync() {
            this.ScheduleAllRouteStopsAsync(null);
        }
        
        /// <summary>
        /// Lazily builds ScheduleAllRouteStopsOperationCompleted, then starts the call with an
        /// empty argument list.
        /// </summary>
        public void ScheduleAllRouteStopsAsync(object userState) {
            if ((this.ScheduleAllRouteStopsOperationCompleted == null)) {
                this.ScheduleAllRouteStopsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnScheduleAllRouteStopsOperationCompleted);
            }
            this.InvokeAsync("ScheduleAllRouteStops", new object[0], this.ScheduleAllRouteStopsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Surfaces errors only through the event args; a caller that never subscribes cannot
        /// observe failures of this call.
        /// </summary>
        private void OnScheduleAllRouteStopsOperationCompleted(object arg) {
            if ((this.ScheduleAllRouteStopsCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ScheduleAllRouteStopsCompleted(this, new ScheduleAllRouteStopsCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Parameterless bool operation whose name ends in 2; it is separate from the one-argument
        /// ScheduleSingleRouteStop below and has its own action and callback.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleSingleRouteStop2", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool ScheduleSingleRouteStop2() {
            object[] results = this.Invoke("ScheduleSingleRouteStop2", new object[] {
                    });
            // Returns the server's bool unchanged after unboxing from the first result slot.
            return ((bool)(results[0]));
        }
        
        public void ScheduleSingleRouteStop2Async() {
            this.ScheduleSingleRouteStop2Async(null);
        }
        
        /// <summary>
        /// Uses its own delegate field, so completions never mix with those of the one-argument
        /// ScheduleSingleRouteStop.
        /// </summary>
        public void ScheduleSingleRouteStop2Async(object userState) {
            if ((this.ScheduleSingleRouteStop2OperationCompleted == null)) {
                this.ScheduleSingleRouteStop2OperationCompleted = new System.Threading.SendOrPostCallback(this.OnScheduleSingleRouteStop2OperationCompleted);
            }
            this.InvokeAsync("ScheduleSingleRouteStop2", new object[0], this.ScheduleSingleRouteStop2OperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises ScheduleSingleRouteStop2Completed with the bool result wrapped in typed args.
        /// </summary>
        private void OnScheduleSingleRouteStop2OperationCompleted(object arg) {
            if ((this.ScheduleSingleRouteStop2Completed != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ScheduleSingleRouteStop2Completed(this, new ScheduleSingleRouteStop2CompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Same Guid parameter shape as ScheduleRouteStop but a different SOAP action, so the
        /// server can tell the two requests apart.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleSingleRouteStop", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool ScheduleSingleRouteStop(System.Guid RouteStopID) {
            object[] results = this.Invoke("ScheduleSingleRouteStop", new object[] {
                        RouteStopID});
            // The bool is unboxed from slot 0 of the reply.
            return ((bool)(results[0]));
        }
        
        public void ScheduleSingleRouteStopAsync(System.Guid RouteStopID) {
            this.ScheduleSingleRouteStopAsync(RouteStopID, null);
        }
        
        /// <summary>
        /// Async start; the Guid argument and the state object are captured when InvokeAsync is
        /// called.
        /// </summary>
        public void ScheduleSingleRouteStopAsync(System.Guid RouteStopID, object userState) {
            if ((this.ScheduleSingleRouteStopOperationCompleted == null)) {
                this.ScheduleSingleRouteStopOperationCompleted = new System.Threading.SendOrPostCallback(this.OnScheduleSingleRouteStopOperationCompleted);
            }
            this.InvokeAsync("ScheduleSingleRouteStop", new object[] {
                        RouteStopID}, this.ScheduleSingleRouteStopOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps and forwards the ScheduleSingleRouteStop completion to its subscribers.
        /// </summary>
        private void OnScheduleSingleRouteStopOperationCompleted(object arg) {
            if ((this.ScheduleSingleRouteStopCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ScheduleSingleRouteStopCompleted(this, new ScheduleSingleRouteStopCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Three arguments in a fixed order: the route stop Guid, a DateTime, and a bool flag. The
        /// DateTime is written according to its Kind, so a caller should set the Kind to match what
        /// the parameter name expects.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ScheduleSingleRouteStopOnDate", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public bool ScheduleSingleRouteStopOnDate(System.Guid RouteStopID, System.DateTime ScheduleOnUtc, bool AdvanceLastRunDate) {
            // Array order matches the signature exactly; reordering would bind the values to the
            // wrong elements on the wire.
            object[] results = this.Invoke("ScheduleSingleRouteStopOnDate", new object[] {
                        RouteStopID,
                        ScheduleOnUtc,
                        AdvanceLastRunDate});
            // The bool result is unboxed from the first result slot.
            return ((bool)(results[0]));
        }
        
        public void ScheduleSingleRouteStopOnDateAsync(System.Guid RouteStopID, System.DateTime ScheduleOnUtc, bool AdvanceLastRunDate) {
            this.ScheduleSingleRouteStopOnDateAsync(RouteStopID, ScheduleOnUtc, AdvanceLastRunDate, null);
        }
        
        /// <summary>
        /// All three arguments plus the user state are handed to InvokeAsync; nothing is validated
        /// before the request is queued.
        /// </summary>
        public void ScheduleSingleRouteStopOnDateAsync(System.Guid RouteStopID, System.DateTime ScheduleOnUtc, bool AdvanceLastRunDate, object userState) {
            if ((this.ScheduleSingleRouteStopOnDateOperationCompleted == null)) {
                this.ScheduleSingleRouteStopOnDateOperationCompleted = new System.Threading.SendOrPostCallback(this.OnScheduleSingleRouteStopOnDateOperationCompleted);
            }
            // Must carry the same positional array as the synchronous path so both serialize
            // identically.
            this.InvokeAsync("ScheduleSingleRouteStopOnDate", new object[] {
                        RouteStopID,
                        ScheduleOnUtc,
                        AdvanceLastRunDate}, this.ScheduleSingleRouteStopOnDateOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion for the dated scheduling call, raised only when a subscriber exists.
        /// </summary>
        private void OnScheduleSingleRouteStopOnDateOperationCompleted(object arg) {
            if ((this.ScheduleSingleRouteStopOnDateCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.ScheduleSingleRouteStopOnDateCompleted(this, new ScheduleSingleRouteStopOnDateCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Parameterless operation returning a string generated by the server; every call is a
        /// separate network round trip.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GenerateTrackingNumber", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GenerateTrackingNumber() {
            object[] results = this.Invoke("GenerateTrackingNumber", new object[] {
                    });
            // A string cast, so a missing value becomes null rather than throwing.
            return ((string)(results[0]));
        }
        
        public void GenerateTrackingNumberAsync() {
            this.GenerateTrackingNumberAsync(null);
        }
        
        /// <summary>
        /// Async generation request; the result arrives through GenerateTrackingNumberCompleted.
        /// </summary>
        public void GenerateTrackingNumberAsync(object userState) {
            if ((this.GenerateTrackingNumberOperationCompleted == null)) {
                this.GenerateTrackingNumberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGenerateTrackingNumberOperationCompleted);
            }
            this.InvokeAsync("GenerateTrackingNumber", new object[0], this.GenerateTrackingNumberOperationCompleted, userState);
        }
        
        /// <summary>
        /// Typed wrapper for the generated string, delivered on the captured synchronization
        /// context.
        /// </summary>
        private void OnGenerateTrackingNumberOperationCompleted(object arg) {
            if ((this.GenerateTrackingNumberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GenerateTrackingNumberCompleted(this, new GenerateTrackingNumberCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// The two string literals are joined at compile time into one constant SOAP action, so the
        /// split does not change the action value.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GenerateTrackingNumberWithContext" +
            "", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string GenerateTrackingNumberWithContext(TrackingNumberGenerationContext context) {
            // The context object is serialized by XmlSerializer according to its own public
            // members; a null context is passed through to the serializer as-is.
            object[] results = this.Invoke("GenerateTrackingNumberWithContext", new object[] {
                        context});
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Null-state overload of the context-based generator.
        /// </summary>
        public void GenerateTrackingNumberWithContextAsync(TrackingNumberGenerationContext context) {
            this.GenerateTrackingNumberWithContextAsync(context, null);
        }
        
        /// <summary>
        /// Lazily creates GenerateTrackingNumberWithContextOperationCompleted, then queues the call
        /// with the context.
        /// </summary>
        public void GenerateTrackingNumberWithContextAsync(TrackingNumberGenerationContext context, object userState) {
            if ((this.GenerateTrackingNumberWithContextOperationCompleted == null)) {
                this.GenerateTrackingNumberWithContextOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGenerateTrackingNumberWithContextOperationCompleted);
            }
            this.InvokeAsync("GenerateTrackingNumberWithContext", new object[] {
                        context}, this.GenerateTrackingNumberWithContextOperationCompleted, userState);
        }
        
        /// <summary>
        /// Forwards the context-based generation result through
        /// GenerateTrackingNumberWithContextCompleted.
        /// </summary>
        private void OnGenerateTrackingNumberWithContextOperationCompleted(object arg) {
            if ((this.GenerateTrackingNumberWithContextCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GenerateTrackingNumberWithContextCompleted(this, new GenerateTrackingNumberWithContextCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// Parameterless operation whose reply is a 64-bit integer.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetSequentialTrackingNumber", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public long GetSequentialTrackingNumber() {
            object[] results = this.Invoke("GetSequentialTrackingNumber", new object[] {
                    });
            // Unboxing to long needs an exact boxed long; a boxed int would throw
            // InvalidCastException even though the value would fit.
            return ((long)(results[0]));
        }
        
        public void GetSequentialTrackingNumberAsync() {
            this.GetSequentialTrackingNumberAsync(null);
        }
        
        /// <summary>
        /// Async form; each call posts its own completion, even when calls overlap.
        /// </summary>
        public void GetSequentialTrackingNumberAsync(object userState) {
            if ((this.GetSequentialTrackingNumberOperationCompleted == null)) {
                this.GetSequentialTrackingNumberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetSequentialTrackingNumberOperationCompleted);
            }
            this.InvokeAsync("GetSequentialTrackingNumber", new object[0], this.GetSequentialTrackingNumberOperationCompleted, userState);
        }
        
        /// <summary>
        /// Wraps the long result in GetSequentialTrackingNumberCompletedEventArgs.
        /// </summary>
        private void OnGetSequentialTrackingNumberOperationCompleted(object arg) {
            if ((this.GetSequentialTrackingNumberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                this.GetSequentialTrackingNumberCompleted(this, new GetSequentialTrackingNumberCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
        
        /// <summary>
        /// The split literal joins into a single SOAP action string; the operation itself takes no
        /// arguments.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetCommittedSequentialTrackingNu" +
            "mber", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public long GetCommittedSequentialTrackingNumber() {
            object[] results = this.Invoke("GetCommittedSequentialTrackingNumber", new object[] {
                    });
            // The same exact-type unboxing as GetSequentialTrackingNumber: the reply must be a
            // boxed long.
            return ((long)(results[0]));
        }
        
        public void GetCommittedSequentialTrackingNumberAsync() {
            this.GetCommittedSequentialTrackingNumberAsync(null);
        }
        
        /// <summary>
        /// Lazy delegate creation, then InvokeAsync with an empty argument array.
        /// </summary>
        public void GetCommittedSequentialTrackingNumberAsync(object userState) {
            if ((this.GetCommittedSequentialTrackingNumberOperationCompleted == null)) {
                this.GetCommittedSequentialTrackingNumberOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetCommittedSequentialTrackingNumberOperationCompleted);
            }
            this.InvokeAsync("GetCommittedSequentialTrackingNumber", new object[0], this.GetCommittedSequentialTrackingNumberOperationCompleted, userState);
        }
        
        /// <summary>
        /// Last completion handler in this class; it follows the same null-check, cast and wrap
        /// steps as the others.
        /// </summary>
        private void OnGetCommittedSequentialTrackingNumberOperationCompleted(object arg) {
            if ((this.GetCommittedSequentialTrackingNumberCompleted != null)) {
                System.Web.Services.Protocols.InvokeCompletedEventArgs e = ((System.Web.Services.Protocols.InvokeCompletedEventArgs)(arg));
                // Results, Error, Cancelled and UserState are passed through unchanged to the
                // typed args.
                this.GetCommittedSequentialTrackingNumberCompleted(this, new GetCommittedSequentialTrackingNumberCompletedEventArgs(e.Results, e.Error, e.Cancelled, e.UserState));
            }
        }
    }
}
