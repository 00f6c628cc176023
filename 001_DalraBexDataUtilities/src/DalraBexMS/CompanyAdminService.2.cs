#pragma warning disable 1591

namespace DalraBex.DataUtilities.DalraBexMS {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;
    
    
    public partial class CompanyAdminService : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <remarks/>
        public event GenerateTrackingNumberWithContextCompletedEventHandler GenerateTrackingNumberWithContextCompleted {
            // The += operator builds a new multicast delegate with the handler added at the end.
            // Adding the same handler twice makes it run twice per raise, and adding null leaves
            // the list unchanged.
            add { GenerateTrackingNumberWithContextCompletedEvent += value; }
            // The -= operator removes only the last matching occurrence. Removing a handler that
            // was never added, or removing from a null field, leaves the field as it was. Removing
            // the only handler sets the field back to null.
            remove { GenerateTrackingNumberWithContextCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetSequentialTrackingNumberCompletedEventHandler GetSequentialTrackingNumberCompleted {
            // Handlers run in the order they were added: if A is subscribed and then B, a raise
            // calls A before B.
            add { GetSequentialTrackingNumberCompletedEvent += value; }
            remove { GetSequentialTrackingNumberCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetCommittedSequentialTrackingNumberCompletedEventHandler GetCommittedSequentialTrackingNumberCompleted {
            // If A, B, A is subscribed, one removal of A leaves A, B, because the match is
            // searched from the end of the list.
            add { GetCommittedSequentialTrackingNumberCompletedEvent += value; }
            remove { GetCommittedSequentialTrackingNumberCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event SetSequentialTrackingNumberCompletedEventHandler SetSequentialTrackingNumberCompleted {
            // Delegates are immutable, so these accessors replace the field reference rather than
            // changing the list in place. A copy of the field taken before a change still holds
            // the old handlers.
            add { SetSequentialTrackingNumberCompletedEvent += value; }
            remove { SetSequentialTrackingNumberCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GenerateRandomCustomerAccountNumberCompletedEventHandler GenerateRandomCustomerAccountNumberCompleted {
            add { GenerateRandomCustomerAccountNumberCompletedEvent += value; }
            remove { GenerateRandomCustomerAccountNumberCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GeneratePriceSetAutoNumberIDCompletedEventHandler GeneratePriceSetAutoNumberIDCompleted {
            // A null field means there are no subscribers, so code that raises this event has to
            // check for null before invoking it.
            add { GeneratePriceSetAutoNumberIDCompletedEvent += value; }
            remove { GeneratePriceSetAutoNumberIDCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event CountScheduledDeliveriesCompletedEventHandler CountScheduledDeliveriesCompleted {
            add { CountScheduledDeliveriesCompletedEvent += value; }
            remove { CountScheduledDeliveriesCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetScheduledStopsCompletedEventHandler GetScheduledStopsCompleted {
            add { GetScheduledStopsCompletedEvent += value; }
            remove { GetScheduledStopsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetScheduledRouteStopsCompletedEventHandler GetScheduledRouteStopsCompleted {
            // From outside the class, the event allows only add and remove. Other code cannot
            // raise it, read it, or replace the whole list.
            add { GetScheduledRouteStopsCompletedEvent += value; }
            remove { GetScheduledRouteStopsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetRouteStopLastRunDateCompletedEventHandler GetRouteStopLastRunDateCompleted {
            add { GetRouteStopLastRunDateCompletedEvent += value; }
            remove { GetRouteStopLastRunDateCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetRouteStopLastRunDateListCompletedEventHandler GetRouteStopLastRunDateListCompleted {
            add { GetRouteStopLastRunDateListCompletedEvent += value; }
            remove { GetRouteStopLastRunDateListCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event GetRouteStopSchedulingLogCompletedEventHandler GetRouteStopSchedulingLogCompleted {
            add { GetRouteStopSchedulingLogCompletedEvent += value; }
            remove { GetRouteStopSchedulingLogCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event LoadDriversZonesCompletedEventHandler LoadDriversZonesCompleted {
            add { LoadDriversZonesCompletedEvent += value; }
            remove { LoadDriversZonesCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event LoadDriversLastDestCompletedEventHandler LoadDriversLastDestCompleted {
            add { LoadDriversLastDestCompletedEvent += value; }
            remove { LoadDriversLastDestCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UnassignedOrderIDsCompletedEventHandler UnassignedOrderIDsCompleted {
            // The accessors run only for += and -= on the event. Assigning to the event with =
            // from another class does not compile.
            add { UnassignedOrderIDsCompletedEvent += value; }
            remove { UnassignedOrderIDsCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event UnassignedOrderForDispatchingViewCompletedEventHandler UnassignedOrderForDispatchingViewCompleted {
            add { UnassignedOrderForDispatchingViewCompletedEvent += value; }
            remove { UnassignedOrderForDispatchingViewCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event LoadDriversListViewCompletedEventHandler LoadDriversListViewCompleted {
            add { LoadDriversListViewCompletedEvent += value; }
            remove { LoadDriversListViewCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event OrderHistoryCompletedEventHandler OrderHistoryCompleted {
            add { OrderHistoryCompletedEvent += value; }
            remove { OrderHistoryCompletedEvent -= value; }
        }

        /// <remarks/>
        public event ValidUserCompletedEventHandler ValidUserCompleted {
            add { ValidUserCompletedEvent += value; }
            remove { ValidUserCompletedEvent -= value; }
        }

        /// <remarks/>
        public event LogInCompletedEventHandler LogInCompleted {
            // The delegate list keeps a reference to each handler's target object, so that object
            // stays reachable for as long as this client does, until the handler is removed.
            add { LogInCompletedEvent += value; }
            remove { LogInCompletedEvent -= value; }
        }
        
        /// <remarks/>
        public event LogInReturnTokenCompletedEventHandler LogInReturnTokenCompleted {
            // As with the other accessors, this one changes only its own field, so subscribing
            // here has no effect on any other event's handlers.
            add { LogInReturnTokenCompletedEvent += value; }
            remove { LogInReturnTokenCompletedEvent -= value; }
        }
    }
}

#pragma warning restore 1591
