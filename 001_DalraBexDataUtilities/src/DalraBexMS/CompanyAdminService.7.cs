/*
 * Wraps calls to a remote SOAP web service for company administration. Each operation has a
 * blocking method that sends its arguments with Invoke and casts the first element of the reply
 * array, plus two Async overloads that start the same call through InvokeAsync. The shorter
 * overload forwards a null userState. The longer one creates its completion callback on first use
 * and keeps it in a field for reuse. When the call finishes, the matching On...Completed method
 * raises that operation's completed event. Value-returning operations pass the raw results to a
 * typed event-args class. The others use the plain AsyncCompletedEventArgs.
 */
namespace DalraBex.DataUtilities.DalraBexMS {
    using System.Data;
    using Microsoft.VisualBasic;
    using System;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    using System.ComponentModel;
    
    
    public partial class CompanyAdminService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Starts the count request without blocking and sends an empty argument array. The
        /// callback delegate is created only when its field is still null, so later calls reuse one
        /// delegate instead of allocating a new one. That same delegate serves every outstanding
        /// count request. The userState travels with the call and comes back unchanged in the
        /// completion args, which lets a caller with several requests in flight tell the replies
        /// apart.
        /// </summary>
        public void PendingEventsToProcessCountAsync(object userState) {
            if ((this.PendingEventsToProcessCountOperationCompleted == null)) {
                this.PendingEventsToProcessCountOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPendingEventsToProcessCountOperationCompleted);
            }
            // InvokeAsync returns at once. The callback is posted later through the
            // synchronization context captured when the call began, so in a UI application the
            // completed event is raised on the thread that called this method.
            this.InvokeAsync("PendingEventsToProcessCount", new object[0], this.PendingEventsToProcessCountOperationCompleted, userState);
        }
        /// <summary>
        /// InvokeAsync hands this callback an InvokeCompletedEventArgs, and the direct cast depends
        /// on that. A wrong type would throw here instead of raising the event.
        /// </summary>
        private void OnPendingEventsToProcessCountOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.PendingEventsToProcessCountCompletedEvent != null)) {
                // The handler list is copied into a local before the second null test. If the last
                // subscriber detaches between the outer test and the call, the local still holds
                // the earlier list, so the call cannot hit a null reference.
                PendingEventsToProcessCountCompletedEventHandler evt = this.PendingEventsToProcessCountCompletedEvent;
                // A failed call arrives here with Error set rather than throwing. Results is
                // passed on whole, and should not be relied on when Error is non-null or Cancelled
                // is true.
                if(evt!=null)evt(this, new PendingEventsToProcessCountCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// The first string becomes the SOAPAction header. With Literal use and Wrapped style, the
        /// request body is one element named after the operation in the request namespace, with
        /// each parameter as a child element. The reply is unwrapped the same way.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PendingEventsToProcessTot" +
            "als", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string PendingEventsToProcessTotals() {
            // Invoke blocks the calling thread until the reply arrives, and a SOAP fault from the
            // service surfaces here as an exception. The name string is matched against this
            // class's methods to find the SOAP metadata above. Renaming the method without
            // changing the string therefore breaks the call.
            object[] results = this.Invoke("PendingEventsToProcessTotals", new object[0]);
            // The reply's single value is element zero. Casting null to string yields null, so an
            // empty or absent result returns null rather than failing.
            return ((string)(results[0]));
        }
        
        /// <summary>
        /// Passing null as userState means handlers cannot use the state to tell apart several
        /// totals requests started this way.
        /// </summary>
        public void PendingEventsToProcessTotalsAsync() {
            this.PendingEventsToProcessTotalsAsync(null);
        }
        
        /// <summary>
        /// Uses the same lazy-callback pattern as the count request. The operation name given to
        /// InvokeAsync must be the same string the blocking method passes to Invoke, since both
        /// look up the same SOAP metadata.
        /// </summary>
        public void PendingEventsToProcessTotalsAsync(object userState) {
            if ((this.PendingEventsToProcessTotalsOperationCompleted == null)) {
                this.PendingEventsToProcessTotalsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPendingEventsToProcessTotalsOperationCompleted);
            }
            this.InvokeAsync("PendingEventsToProcessTotals", new object[0], this.PendingEventsToProcessTotalsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Runs when the totals request ends, whether it succeeded, failed or was cancelled. The
        /// three cases differ only in the Error and Cancelled values handed on.
        /// </summary>
        private void OnPendingEventsToProcessTotalsOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.PendingEventsToProcessTotalsCompletedEvent != null)) {
                PendingEventsToProcessTotalsCompletedEventHandler evt = this.PendingEventsToProcessTotalsCompletedEvent;
                // The typed args class receives the raw Results array rather than a string.
                // Handlers get the outcome flags and the data together.
                if(evt!=null)evt(this, new PendingEventsToProcessTotalsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        /// <summary>
        /// A DataSet reply travels as an inline schema followed by a diffgram, so both the table
        /// structure and the rows are rebuilt on this side.
        /// </summary>
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PendingEventsToProcess", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet PendingEventsToProcess() {
            object[] results = this.Invoke("PendingEventsToProcess", new object[0]);
            // The cast fails only if the reply holds something other than a DataSet. A null
            // element comes back as null.
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null userState to the overload that does the work.
        /// </summary>
        public void PendingEventsToProcessAsync() {
            this.PendingEventsToProcessAsync(null);
        }
        
        /// <summary>
        /// The delegate kept in this field is reused by every later PendingEventsToProcess async
        /// call on the same client instance.
        /// </summary>
        public void PendingEventsToProcessAsync(object userState) {
            if ((this.PendingEventsToProcessOperationCompleted == null)) {
                this.PendingEventsToProcessOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPendingEventsToProcessOperationCompleted);
            }
            this.InvokeAsync("PendingEventsToProcess", new object[0], this.PendingEventsToProcessOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises PendingEventsToProcessCompletedEvent with the raw results array. Nothing happens
        /// when no handler is attached, and the reply is then simply dropped.
        /// </summary>
        private void OnPendingEventsToProcessOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.PendingEventsToProcessCompletedEvent != null)) {
                PendingEventsToProcessCompletedEventHandler evt = this.PendingEventsToProcessCompletedEvent;
                if(evt!=null)evt(this, new PendingEventsToProcessCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ProcessPendingEventsSynchron" +
            "ous", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ProcessPendingEventsSynchronous(bool ProcessAll) {
            // The bool is sent as the only child of the request wrapper. The operation returns
            // nothing, so the reply array is discarded, and success is known only by the absence
            // of an exception.
            this.Invoke("ProcessPendingEventsSynchronous", new object[] {
                        ProcessAll});
        }
        
        /// <summary>
        /// Forwards ProcessAll unchanged together with a null userState.
        /// </summary>
        public void ProcessPendingEventsSynchronousAsync(bool ProcessAll) {
            this.ProcessPendingEventsSynchronousAsync(ProcessAll, null);
        }
        
        /// <summary>
        /// The argument array must keep ProcessAll as its only element, in the same position as the
        /// blocking method's parameter list.
        /// </summary>
        public void ProcessPendingEventsSynchronousAsync(bool ProcessAll, object userState) {
            if ((this.ProcessPendingEventsSynchronousOperationCompleted == null)) {
                this.ProcessPendingEventsSynchronousOperationCompleted = new System.Threading.SendOrPostCallback(this.OnProcessPendingEventsSynchronousOperationCompleted);
            }
            this.InvokeAsync("ProcessPendingEventsSynchronous", new object[] {
                        ProcessAll}, this.ProcessPendingEventsSynchronousOperationCompleted, userState);
        }
        
        /// <summary>
        /// With no return value, completion uses the plain AsyncCompletedEventArgs. The Results
        /// array from InvokeAsync is not passed on.
        /// </summary>
        private void OnProcessPendingEventsSynchronousOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.ProcessPendingEventsSynchronousCompletedEvent != null)) {
                ProcessPendingEventsSynchronousCompletedEventHandler evt = this.ProcessPendingEventsSynchronousCompletedEvent;
                // Only Error, Cancelled and UserState reach the handler, so a handler learns of
                // failure solely through Error.
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ProcessPendingEvents", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void ProcessPendingEvents(bool ProcessAll) {
            // On this side the call differs from ProcessPendingEventsSynchronous only in the
            // operation name. Any difference in behaviour comes from the service.
            this.Invoke("ProcessPendingEvents", new object[] {
                        ProcessAll});
        }
        
        /// <summary>
        /// Convenience overload for callers that do not need to match completions to requests.
        /// </summary>
        public void ProcessPendingEventsAsync(bool ProcessAll) {
            this.ProcessPendingEventsAsync(ProcessAll, null);
        }
        
        /// <summary>
        /// The callback field is checked and set without locking. If two threads race here, each
        /// may create a delegate, but both point at the same handler method.
        /// </summary>
        public void ProcessPendingEventsAsync(bool ProcessAll, object userState) {
            if ((this.ProcessPendingEventsOperationCompleted == null)) {
                this.ProcessPendingEventsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnProcessPendingEventsOperationCompleted);
            }
            this.InvokeAsync("ProcessPendingEvents", new object[] {
                        ProcessAll}, this.ProcessPendingEventsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises ProcessPendingEventsCompletedEvent with only the outcome flags and the caller's
        /// userState.
        /// </summary>
        private void OnProcessPendingEventsOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.ProcessPendingEventsCompletedEvent != null)) {
                ProcessPendingEventsCompletedEventHandler evt = this.ProcessPendingEventsCompletedEvent;
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/RemoveEventFromProcessing", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void RemoveEventFromProcessing(System.Guid itemID) {
            // The Guid is written as text in the standard hyphenated hexadecimal layout, for
            // example 00000000-0000-0000-0000-000000000000 for Guid.Empty.
            this.Invoke("RemoveEventFromProcessing", new object[] {
                        itemID});
        }
        
        /// <summary>
        /// Forwards the item ID with a null userState.
        /// </summary>
        public void RemoveEventFromProcessingAsync(System.Guid itemID) {
            this.RemoveEventFromProcessingAsync(itemID, null);
        }
        
        /// <summary>
        /// The itemID is boxed into the argument array, so later changes to the caller's variable
        /// do not affect a request already started.
        /// </summary>
        public void RemoveEventFromProcessingAsync(System.Guid itemID, object userState) {
            if ((this.RemoveEventFromProcessingOperationCompleted == null)) {
                this.RemoveEventFromProcessingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRemoveEventFromProcessingOperationCompleted);
            }
            this.InvokeAsync("RemoveEventFromProcessing", new object[] {
                        itemID}, this.RemoveEventFromProcessingOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion for a single-item removal. No value comes back, so the plain completed args
        /// are used.
        /// </summary>
        private void OnRemoveEventFromProcessingOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.RemoveEventFromProcessingCompletedEvent != null)) {
                RemoveEventFromProcessingCompletedEventHandler evt = this.RemoveEventFromProcessingCompletedEvent;
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/RemoveAllEventsFromProcessin" +
            "g", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void RemoveAllEventsFromProcessing() {
            // Takes no arguments and returns nothing. An empty array is still passed, because
            // Invoke requires a parameter array.
            this.Invoke("RemoveAllEventsFromProcessing", new object[0]);
        }
        
        /// <summary>
        /// Forwards with a null userState.
        /// </summary>
        public void RemoveAllEventsFromProcessingAsync() {
            this.RemoveAllEventsFromProcessingAsync(null);
        }
        
        /// <summary>
        /// Starts the removal of all events without blocking, and reuses the callback once it has
        /// been created.
        /// </summary>
        public void RemoveAllEventsFromProcessingAsync(object userState) {
            if ((this.RemoveAllEventsFromProcessingOperationCompleted == null)) {
                this.RemoveAllEventsFromProcessingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnRemoveAllEventsFromProcessingOperationCompleted);
            }
            this.InvokeAsync("RemoveAllEventsFromProcessing", new object[0], this.RemoveAllEventsFromProcessingOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises RemoveAllEventsFromProcessingCompletedEvent. A handler should check Error to
        /// learn whether the removal failed.
        /// </summary>
        private void OnRemoveAllEventsFromProcessingOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.RemoveAllEventsFromProcessingCompletedEvent != null)) {
                RemoveAllEventsFromProcessingCompletedEventHandler evt = this.RemoveAllEventsFromProcessingCompletedEvent;
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SendEmailMessageWithPDFAtta" +
            "chment", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SendEmailMessageWithPDFAttachment(string ToAddress, string SubjectText, string BodyText, [System.Xml.Serialization.XmlElementAttribute(DataType="base64Binary")] byte[] Attachment, string filename) {
            // The argument order must match the parameter order of this method, because the
            // serializer pairs array positions with the declared parameters.
            this.Invoke("SendEmailMessageWithPDFAttachment", new object[] {
                        ToAddress,
                        SubjectText,
                        BodyText,
                        Attachment,
                        filename});
        }
        
        /// <summary>
        /// Forwards all five values in their original order, plus a null userState.
        /// </summary>
        public void SendEmailMessageWithPDFAttachmentAsync(string ToAddress, string SubjectText, string BodyText, byte[] Attachment, string filename) {
            this.SendEmailMessageWithPDFAttachmentAsync(ToAddress, SubjectText, BodyText, Attachment, filename, null);
        }
        
        /// <summary>
        /// The asynchronous overload carries no base64 attribute of its own. The encoding comes
        /// from the blocking method's signature, which InvokeAsync looks up by name.
        /// </summary>
        public void SendEmailMessageWithPDFAttachmentAsync(string ToAddress, string SubjectText, string BodyText, byte[] Attachment, string filename, object userState) {
            if ((this.SendEmailMessageWithPDFAttachmentOperationCompleted == null)) {
                this.SendEmailMessageWithPDFAttachmentOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSendEmailMessageWithPDFAttachmentOperationCompleted);
            }
            this.InvokeAsync("SendEmailMessageWithPDFAttachment", new object[] {
                        ToAddress,
                        SubjectText,
                        BodyText,
                        Attachment,
                        filename}, this.SendEmailMessageWithPDFAttachmentOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion for the attachment send. No value comes back, so only Error, Cancelled and
        /// UserState are handed on.
        /// </summary>
        private void OnSendEmailMessageWithPDFAttachmentOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.SendEmailMessageWithPDFAttachmentCompletedEvent != null)) {
                SendEmailMessageWithPDFAttachmentCompletedEventHandler evt = this.SendEmailMessageWithPDFAttachmentCompletedEvent;
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SendEmailMessage", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SendEmailMessage(string ToAddress, string SubjectText, string BodyText) {
            // The three strings are sent as separate child elements in the order given. A null
            // string is written as an absent or nil element rather than as an empty one.
            this.Invoke("SendEmailMessage", new object[] {
                        ToAddress,
                        SubjectText,
                        BodyText});
        }
        
        /// <summary>
        /// Forwards the three strings with a null userState.
        /// </summary>
        public void SendEmailMessageAsync(string ToAddress, string SubjectText, string BodyText) {
            this.SendEmailMessageAsync(ToAddress, SubjectText, BodyText, null);
        }
        
        /// <summary>
        /// Starts the plain email send without blocking. The callback delegate is shared by all
        /// plain email sends made through this client.
        /// </summary>
        public void SendEmailMessageAsync(string ToAddress, string SubjectText, string BodyText, object userState) {
            if ((this.SendEmailMessageOperationCompleted == null)) {
                this.SendEmailMessageOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSendEmailMessageOperationCompleted);
            }
            this.InvokeAsync("SendEmailMessage", new object[] {
                        ToAddress,
                        SubjectText,
                        BodyText}, this.SendEmailMessageOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises SendEmailMessageCompletedEvent with the outcome flags once the send finishes.
        /// </summary>
        private void OnSendEmailMessageOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.SendEmailMessageCompletedEvent != null)) {
                SendEmailMessageCompletedEventHandler evt = this.SendEmailMessageCompletedEvent;
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/SubmitShipmentForProcessing", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void SubmitShipmentForProcessing(System.Guid itemID, Events eventType) {
            // The Events value is serialized by its member name, not its number. A value that is
            // not a named member of Events makes serialization fail before anything is sent.
            this.Invoke("SubmitShipmentForProcessing", new object[] {
                        itemID,
                        eventType});
        }
        
        /// <summary>
        /// Forwards the ID and event type with a null userState.
        /// </summary>
        public void SubmitShipmentForProcessingAsync(System.Guid itemID, Events eventType) {
            this.SubmitShipmentForProcessingAsync(itemID, eventType, null);
        }
        
        /// <summary>
        /// Both arguments are boxed into the array in declared order: item ID first, event type
        /// second.
        /// </summary>
        public void SubmitShipmentForProcessingAsync(System.Guid itemID, Events eventType, object userState) {
            if ((this.SubmitShipmentForProcessingOperationCompleted == null)) {
                this.SubmitShipmentForProcessingOperationCompleted = new System.Threading.SendOrPostCallback(this.OnSubmitShipmentForProcessingOperationCompleted);
            }
            this.InvokeAsync("SubmitShipmentForProcessing", new object[] {
                        itemID,
                        eventType}, this.SubmitShipmentForProcessingOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion for the shipment submission, raised with the plain completed args because the
        /// operation returns nothing.
        /// </summary>
        private void OnSubmitShipmentForProcessingOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.SubmitShipmentForProcessingCompletedEvent != null)) {
                SubmitShipmentForProcessingCompletedEventHandler evt = this.SubmitShipmentForProcessingCompletedEvent;
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetArchivedRowInfo", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int GetArchivedRowInfo(string tableName) {
            // The table name is sent as a single string element.
            object[] results = this.Invoke("GetArchivedRowInfo", new object[] {
                        tableName});
            // Unboxing to int needs a boxed int in element zero. A null there would throw
            // NullReferenceException instead of returning a number.
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Forwards the table name with a null userState.
        /// </summary>
        public void GetArchivedRowInfoAsync(string tableName) {
            this.GetArchivedRowInfoAsync(tableName, null);
        }
        
        /// <summary>
        /// Starts the row-info query without blocking and reuses the callback once it has been
        /// created.
        /// </summary>
        public void GetArchivedRowInfoAsync(string tableName, object userState) {
            if ((this.GetArchivedRowInfoOperationCompleted == null)) {
                this.GetArchivedRowInfoOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetArchivedRowInfoOperationCompleted);
            }
            this.InvokeAsync("GetArchivedRowInfo", new object[] {
                        tableName}, this.GetArchivedRowInfoOperationCompleted, userState);
        }
        
        /// <summary>
        /// The int result stays inside the raw Results array handed to the typed args. The handler
        /// receives it only through that class.
        /// </summary>
        private void OnGetArchivedRowInfoOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.GetArchivedRowInfoCompletedEvent != null)) {
                GetArchivedRowInfoCompletedEventHandler evt = this.GetArchivedRowInfoCompletedEvent;
                if(evt!=null)evt(this, new GetArchivedRowInfoCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/PurgeArchivedRows", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public int PurgeArchivedRows(string tableName) {
            // Returns the service's integer result for the given table name.
            object[] results = this.Invoke("PurgeArchivedRows", new object[] {
                        tableName});
            // Uses the same unboxing as GetArchivedRowInfo, so element zero must be a boxed int.
            return ((int)(results[0]));
        }
        
        /// <summary>
        /// Forwards the table name with a null userState.
        /// </summary>
        public void PurgeArchivedRowsAsync(string tableName) {
            this.PurgeArchivedRowsAsync(tableName, null);
        }
        
        /// <summary>
        /// Starts the purge without blocking. The synchronous form blocks the calling thread until
        /// the service replies.
        /// </summary>
        public void PurgeArchivedRowsAsync(string tableName, object userState) {
            if ((this.PurgeArchivedRowsOperationCompleted == null)) {
                this.PurgeArchivedRowsOperationCompleted = new System.Threading.SendOrPostCallback(this.OnPurgeArchivedRowsOperationCompleted);
            }
            this.InvokeAsync("PurgeArchivedRows", new object[] {
                        tableName}, this.PurgeArchivedRowsOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises PurgeArchivedRowsCompletedEvent with the raw results, so a handler can read the
        /// returned count.
        /// </summary>
        private void OnPurgeArchivedRowsOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.PurgeArchivedRowsCompletedEvent != null)) {
                PurgeArchivedRowsCompletedEventHandler evt = this.PurgeArchivedRowsCompletedEvent;
                if(evt!=null)evt(this, new PurgeArchivedRowsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/UpdateTrackingDriverSortOr" +
            "der", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public void UpdateTrackingDriverSortOrder(string[] list) {
            // The array is wrapped as the single element of a new argument array. Passing list
            // directly would let its strings be taken as separate arguments because of array
            // covariance, so a three-name list would become three parameters.
            this.Invoke("UpdateTrackingDriverSortOrder", new object[] {
                        list});
        }
        
        /// <summary>
        /// Forwards the list with a null userState.
        /// </summary>
        public void UpdateTrackingDriverSortOrderAsync(string[] list) {
            this.UpdateTrackingDriverSortOrderAsync(list, null);
        }
        
        /// <summary>
        /// The same single-element wrapping applies here. The array reference is stored, not
        /// copied, so changing its contents before serialization runs would alter what is sent.
        /// </summary>
        public void UpdateTrackingDriverSortOrderAsync(string[] list, object userState) {
            if ((this.UpdateTrackingDriverSortOrderOperationCompleted == null)) {
                this.UpdateTrackingDriverSortOrderOperationCompleted = new System.Threading.SendOrPostCallback(this.OnUpdateTrackingDriverSortOrderOperationCompleted);
            }
            this.InvokeAsync("UpdateTrackingDriverSortOrder", new object[] {
                        list}, this.UpdateTrackingDriverSortOrderOperationCompleted, userState);
        }
        
        /// <summary>
        /// Completion for the sort-order update. No value comes back, so the plain completed args
        /// are used.
        /// </summary>
        private void OnUpdateTrackingDriverSortOrderOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.UpdateTrackingDriverSortOrderCompletedEvent != null)) {
                UpdateTrackingDriverSortOrderCompletedEventHandler evt = this.UpdateTrackingDriverSortOrderCompletedEvent;
                if(evt!=null)evt(this, new System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/ComputeElegantPairForSer" +
            "verTables", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public string[] ComputeElegantPairForServerTables(string[] tableNames) {
            // As with UpdateTrackingDriverSortOrder, the tableNames array is wrapped so that it
            // travels as one parameter.
            object[] results = this.Invoke("ComputeElegantPairForServerTables", new object[] {
                        tableNames});
            // The reply's first element is cast to string[]. An absent array comes back as null,
            // so callers should test for null before iterating.
            return ((string[])(results[0]));
        }
        
        /// <summary>
        /// Forwards the table names with a null userState.
        /// </summary>
        public void ComputeElegantPairForServerTablesAsync(string[] tableNames) {
            this.ComputeElegantPairForServerTablesAsync(tableNames, null);
        }
        
        /// <summary>
        /// Starts the call without blocking. The array is sent as one wrapped parameter, as in the
        /// blocking form.
        /// </summary>
        public void ComputeElegantPairForServerTablesAsync(string[] tableNames, object userState) {
            if ((this.ComputeElegantPairForServerTablesOperationCompleted == null)) {
                this.ComputeElegantPairForServerTablesOperationCompleted = new System.Threading.SendOrPostCallback(this.OnComputeElegantPairForServerTablesOperationCompleted);
            }
            this.InvokeAsync("ComputeElegantPairForServerTables", new object[] {
                        tableNames}, this.ComputeElegantPairForServerTablesOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises ComputeElegantPairForServerTablesCompletedEvent with the raw results array.
        /// </summary>
        private void OnComputeElegantPairForServerTablesOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.ComputeElegantPairForServerTablesCompletedEvent != null)) {
                ComputeElegantPairForServerTablesCompletedEventHandler evt = this.ComputeElegantPairForServerTablesCompletedEvent;
                if(evt!=null)evt(this, new ComputeElegantPairForServerTablesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/GetAccountActivity", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet GetAccountActivity(System.DateTime StartDate, System.DateTime EndDate) {
            // The two DateTime values are written in XML Schema dateTime form. Each value's Kind
            // decides whether a time-zone offset or a Z marker is written, so Local, Utc and
            // Unspecified values may be read differently by the service.
            object[] results = this.Invoke("GetAccountActivity", new object[] {
                        StartDate,
                        EndDate});
            // Returns the DataSet from element zero, or null if the reply had none.
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <summary>
        /// Forwards both dates with a null userState.
        /// </summary>
        public void GetAccountActivityAsync(System.DateTime StartDate, System.DateTime EndDate) {
            this.GetAccountActivityAsync(StartDate, EndDate, null);
        }
        
        /// <summary>
        /// StartDate and EndDate keep their order in the argument array. Swapping them here would
        /// swap the range the service receives.
        /// </summary>
        public void GetAccountActivityAsync(System.DateTime StartDate, System.DateTime EndDate, object userState) {
            if ((this.GetAccountActivityOperationCompleted == null)) {
                this.GetAccountActivityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGetAccountActivityOperationCompleted);
            }
            this.InvokeAsync("GetAccountActivity", new object[] {
                        StartDate,
                        EndDate}, this.GetAccountActivityOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises GetAccountActivityCompletedEvent with the raw results so a handler can reach the
        /// DataSet.
        /// </summary>
        private void OnGetAccountActivityOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.GetAccountActivityCompletedEvent != null)) {
                GetAccountActivityCompletedEventHandler evt = this.GetAccountActivityCompletedEvent;
                if(evt!=null)evt(this, new GetAccountActivityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
        
        [System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://tempuri.org/Delivery_System/CompanyAdminService/Get12MonthsAccountActivit" +
            "y", RequestNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", ResponseNamespace="http://tempuri.org/Delivery_System/CompanyAdminService", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)]
        public System.Data.DataSet Get12MonthsAccountActivity() {
            // Sends no arguments. Any date range used comes from the service, not from this
            // client.
            object[] results = this.Invoke("Get12MonthsAccountActivity", new object[0]);
            return ((System.Data.DataSet)(results[0]));
        }
        
        /// <summary>
        /// Forwards with a null userState.
        /// </summary>
        public void Get12MonthsAccountActivityAsync() {
            this.Get12MonthsAccountActivityAsync(null);
        }
        
        /// <summary>
        /// Starts the request without blocking. The callback delegate is created once and reused
        /// for later calls.
        /// </summary>
        public void Get12MonthsAccountActivityAsync(object userState) {
            if ((this.Get12MonthsAccountActivityOperationCompleted == null)) {
                this.Get12MonthsAccountActivityOperationCompleted = new System.Threading.SendOrPostCallback(this.OnGet12MonthsAccountActivityOperationCompleted);
            }
            this.InvokeAsync("Get12MonthsAccountActivity", new object[0], this.Get12MonthsAccountActivityOperationCompleted, userState);
        }
        
        /// <summary>
        /// Raises Get12MonthsAccountActivityCompletedEvent only when a handler is attached, passing
        /// the raw results together with the error, cancellation flag and userState.
        /// </summary>
        private void OnGet12MonthsAccountActivityOperationCompleted(object arg) {
            InvokeCompletedEventArgs invokeArgs = ((InvokeCompletedEventArgs)(arg));
            if ((this.Get12MonthsAccountActivityCompletedEvent != null)) {
                Get12MonthsAccountActivityCompletedEventHandler evt = this.Get12MonthsAccountActivityCompletedEvent;
                if(evt!=null)evt(this, new Get12MonthsAccountActivityCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState));
            }
        }
    }
}
