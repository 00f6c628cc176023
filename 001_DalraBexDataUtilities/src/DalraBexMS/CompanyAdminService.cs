/*
 * Keeps subscriber lists for the completion events of a SOAP client's asynchronous calls, one
 * event per call, each backed by its own delegate field. Every add and remove accessor routes
 * through ChangeHandler, which swaps the field's delegate list without a lock, so handlers can be
 * attached or detached from several threads at once. Add builds a longer invocation list and
 * remove builds a shorter one. The field is replaced only if no other thread changed it in
 * between; otherwise the change is rebuilt and retried.
 */
namespace DalraBex.DataUtilities.DalraBexMS {
    public partial class CompanyAdminService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        /// <summary>
        /// Compare-and-swap loop; T must be a delegate type at runtime or the casts throw
        /// InvalidCastException. With add true, the value is appended via Delegate.Combine, so
        /// subscribing the same handler twice makes it run twice. With add false, Delegate.Remove
        /// drops its last occurrence, leaves the list as is if it is absent, and yields null once
        /// the final handler goes.
        /// </summary>
        private static void ChangeHandler<T>(ref T field, T value, bool add) where T : class {
            // Reads a snapshot; the loop never writes to field unless it still holds this
            // snapshot.
            T current = field;
            T previous;
            do {
                previous = current;
                // The casts through object let the generic T be handed to the Delegate methods.
                // changed is built from previous and never from field, so a racing write cannot
                // slip in unseen.
                System.Delegate changed = add
                    ? System.Delegate.Combine((System.Delegate)(object)previous, (System.Delegate)(object)value)
                    : System.Delegate.Remove((System.Delegate)(object)previous, (System.Delegate)(object)value);
                // CompareExchange stores changed only if field still equals previous, and returns
                // what field held. Example: field holds A, and one thread adds B while another
                // adds C at once. The first stores A+B; the second finds A+B instead of A, loops
                // with A+B as previous and stores A+B+C, so neither handler is lost.
                current = System.Threading.Interlocked.CompareExchange<T>(ref field, (T)(object)changed, previous);
            } while ((object)current != (object)previous);
        }

        /// <summary>
        /// Each event passes its own field by ref, so concurrent changes to different events never
        /// force each other to retry.
        /// </summary>
        public event EmailExistsCompletedEventHandler EmailExistsCompleted {
            add { ChangeHandler(ref EmailExistsCompletedEvent, value, true); }
            remove { ChangeHandler(ref EmailExistsCompletedEvent, value, false); }
        }
        
        public event GetCustomerNameCompletedEventHandler GetCustomerNameCompleted {
            add { ChangeHandler(ref GetCustomerNameCompletedEvent, value, true); }
            remove { ChangeHandler(ref GetCustomerNameCompletedEvent, value, false); }
        }
        
        public event GetCompanyNameCompletedEventHandler GetCompanyNameCompleted {
            add { ChangeHandler(ref GetCompanyNameCompletedEvent, value, true); }
            remove { ChangeHandler(ref GetCompanyNameCompletedEvent, value, false); }
        }

		public event LoadCustomersCompletedEventHandler LoadCustomersCompleted {
            add { ChangeHandler(ref LoadCustomersCompletedEvent, value, true); }
            remove { ChangeHandler(ref LoadCustomersCompletedEvent, value, false); }
        }
		
        public event LoadCustomerSchemaCompletedEventHandler LoadCustomerSchemaCompleted {
            add { ChangeHandler(ref LoadCustomerSchemaCompletedEvent, value, true); }
            remove { ChangeHandler(ref LoadCustomerSchemaCompletedEvent, value, false); }
        }
		
		public event UpdateCustomersCompletedEventHandler UpdateCustomersCompleted {
            add { ChangeHandler(ref UpdateCustomersCompletedEvent, value, true); }
            remove { ChangeHandler(ref UpdateCustomersCompletedEvent, value, false); }
        }
		
        public event DeleteCompanyNameCompletedEventHandler DeleteCompanyNameCompleted {
            add { ChangeHandler(ref DeleteCompanyNameCompletedEvent, value, true); }
            remove { ChangeHandler(ref DeleteCompanyNameCompletedEvent, value, false); }
        }
        
        public event MarkOrderAsBilledCompletedEventHandler MarkOrderAsBilledCompleted {
            add { ChangeHandler(ref MarkOrderAsBilledCompletedEvent, value, true); }
            remove { ChangeHandler(ref MarkOrderAsBilledCompletedEvent, value, false); }
        }
		
        public event MarkCycleAsRanCompletedEventHandler MarkCycleAsRanCompleted {
            add { ChangeHandler(ref MarkCycleAsRanCompletedEvent, value, true); }
            remove { ChangeHandler(ref MarkCycleAsRanCompletedEvent, value, false); }
        }
		
        public event MarkCycleAsBilledCompletedEventHandler MarkCycleAsBilledCompleted {
            add { ChangeHandler(ref MarkCycleAsBilledCompletedEvent, value, true); }
            remove { ChangeHandler(ref MarkCycleAsBilledCompletedEvent, value, false); }
        }

		public event GetDriverPositionHistoryCompletedEventHandler GetDriverPositionHistoryCompleted {
            add { ChangeHandler(ref GetDriverPositionHistoryCompletedEvent, value, true); }
            remove { ChangeHandler(ref GetDriverPositionHistoryCompletedEvent, value, false); }
        }
		
        public event GetDriverCompletedEventHandler GetDriverCompleted {
            add { ChangeHandler(ref GetDriverCompletedEvent, value, true); }
            remove { ChangeHandler(ref GetDriverCompletedEvent, value, false); }
        }
        
        public event GetDriverNameCompletedEventHandler GetDriverNameCompleted {
            add { ChangeHandler(ref GetDriverNameCompletedEvent, value, true); }
            remove { ChangeHandler(ref GetDriverNameCompletedEvent, value, false); }
        }
        
        public event GetNotificationLogCompletedEventHandler GetNotificationLogCompleted {
            add { ChangeHandler(ref GetNotificationLogCompletedEvent, value, true); }
            remove { ChangeHandler(ref GetNotificationLogCompletedEvent, value, false); }
        }
        
        public event GetDestinationCompletedEventHandler GetDestinationCompleted {
            add { ChangeHandler(ref GetDestinationCompletedEvent, value, true); }
            remove { ChangeHandler(ref GetDestinationCompletedEvent, value, false); }
        }

        public event ScheduleDeliveriesCompletedEventHandler ScheduleDeliveriesCompleted {
            add { ChangeHandler(ref ScheduleDeliveriesCompletedEvent, value, true); }
            remove { ChangeHandler(ref ScheduleDeliveriesCompletedEvent, value, false); }
        }
        
        public event ScheduleRouteStopCompletedEventHandler ScheduleRouteStopCompleted {
            add { ChangeHandler(ref ScheduleRouteStopCompletedEvent, value, true); }
            remove { ChangeHandler(ref ScheduleRouteStopCompletedEvent, value, false); }
        }

        public event ScheduleAllRouteStopsCompletedEventHandler ScheduleAllRouteStopsCompleted {
            add { ChangeHandler(ref ScheduleAllRouteStopsCompletedEvent, value, true); }
            remove { ChangeHandler(ref ScheduleAllRouteStopsCompletedEvent, value, false); }
        }
        
		/// <summary>
		/// ScheduleSingleRouteStop2Completed has a field separate from
		/// ScheduleSingleRouteStopCompleted, so a handler on one is not called for the other.
		/// </summary>
		public event ScheduleSingleRouteStop2CompletedEventHandler ScheduleSingleRouteStop2Completed {
            add { ChangeHandler(ref ScheduleSingleRouteStop2CompletedEvent, value, true); }
            remove { ChangeHandler(ref ScheduleSingleRouteStop2CompletedEvent, value, false); }
        }
		
		public event ScheduleSingleRouteStopCompletedEventHandler ScheduleSingleRouteStopCompleted {
            add { ChangeHandler(ref ScheduleSingleRouteStopCompletedEvent, value, true); }
            remove { ChangeHandler(ref ScheduleSingleRouteStopCompletedEvent, value, false); }
        }
		
		public event ScheduleSingleRouteStopOnDateCompletedEventHandler ScheduleSingleRouteStopOnDateCompleted {
            add { ChangeHandler(ref ScheduleSingleRouteStopOnDateCompletedEvent, value, true); }
            remove { ChangeHandler(ref ScheduleSingleRouteStopOnDateCompletedEvent, value, false); }
        }
        
        /// <summary>
        /// Removing a handler that was never added leaves GenerateTrackingNumberCompletedEvent
        /// unchanged and throws no exception.
        /// </summary>
        public event GenerateTrackingNumberCompletedEventHandler GenerateTrackingNumberCompleted {
            add { ChangeHandler(ref GenerateTrackingNumberCompletedEvent, value, true); }
            remove { ChangeHandler(ref GenerateTrackingNumberCompletedEvent, value, false); }
        }
    }
}
