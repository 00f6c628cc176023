/*
 * Exposes completion events on a SOAP client proxy whose base class, the framework's
 * SoapHttpClientProtocol, carries the HTTP and SOAP transport. There is one event per remote
 * operation: route calculation, fax pages and prices, route optimization credits, sample price
 * modifiers and workflows, activity logging, download counts, tickets and server time. Each event
 * has explicit accessors that only forward subscribe and unsubscribe to a delegate field with the
 * same name plus the suffix Event. Because of this, code in the class that raises a completion
 * must invoke that field rather than the event itself.
 */
namespace DalraBex.DataUtilities.OTCDService {
    public partial class Service : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        /// <summary>
        /// Subscribing combines the handler into the backing field with +=. A handler added twice
        /// appears twice in the invocation list and needs two removals, and adding null leaves the
        /// field unchanged.
        /// </summary>
        public event CalculateRouteWithBingCompletedEventHandler CalculateRouteWithBingCompleted {
            add { CalculateRouteWithBingCompletedEvent += value; }
            // Removal with -= drops only the last matching occurrence. Removing a handler that was
            // never added leaves the field as it was, and removing the sole handler sets the field
            // back to null.
            remove { CalculateRouteWithBingCompletedEvent -= value; }
        }
        
        /// <summary>
        /// Each route event forwards to its own field, so handlers on the Bing, Google and postal
        /// code route events are kept in separate lists.
        /// </summary>
        public event CalculateRouteWithGoogleCompletedEventHandler CalculateRouteWithGoogleCompleted {
            add { CalculateRouteWithGoogleCompletedEvent += value; }
            remove { CalculateRouteWithGoogleCompletedEvent -= value; }
        }

        public event CalculatePostalCodeRouteDistanceCompletedEventHandler CalculatePostalCodeRouteDistanceCompleted {
            add { CalculatePostalCodeRouteDistanceCompletedEvent += value; }
            remove { CalculatePostalCodeRouteDistanceCompletedEvent -= value; }
        }
        
        /// <summary>
        /// The fax send, balance, credit and price events follow the same forwarding pattern, each
        /// with its own field and its own handler delegate type.
        /// </summary>
        public event SendFaxCompletedEventHandler SendFaxCompleted {
            add { SendFaxCompletedEvent += value; }
            remove { SendFaxCompletedEvent -= value; }
        }

        public event FaxPageBalanceCompletedEventHandler FaxPageBalanceCompleted {
            add { FaxPageBalanceCompletedEvent += value; }
            remove { FaxPageBalanceCompletedEvent -= value; }
        }
    
        public event CreditFaxPageBalanceCompletedEventHandler CreditFaxPageBalanceCompleted {
            add { CreditFaxPageBalanceCompletedEvent += value; }
            remove { CreditFaxPageBalanceCompletedEvent -= value; }
        }
        
        public event CurrentFaxPagePriceCompletedEventHandler CurrentFaxPagePriceCompleted {
            add { CurrentFaxPagePriceCompletedEvent += value; }
            remove { CurrentFaxPagePriceCompletedEvent -= value; }
        }

        /// <summary>
        /// The route optimization credit balance, credit and price events keep separate fields, so
        /// subscribing to one adds nothing to the others.
        /// </summary>
        public event RouteOptimizationCreditBalanceCompletedEventHandler RouteOptimizationCreditBalanceCompleted {
            add { RouteOptimizationCreditBalanceCompletedEvent += value; }
            remove { RouteOptimizationCreditBalanceCompletedEvent -= value; }
        }
        
        public event CreditRouteOptimizationCreditBalanceCompletedEventHandler CreditRouteOptimizationCreditBalanceCompleted {
            add { CreditRouteOptimizationCreditBalanceCompletedEvent += value; }
            remove { CreditRouteOptimizationCreditBalanceCompletedEvent -= value; }
        }
        
        public event RouteOptimizationCreditPricesCompletedEventHandler RouteOptimizationCreditPricesCompleted {
            add { RouteOptimizationCreditPricesCompletedEvent += value; }
            remove { RouteOptimizationCreditPricesCompletedEvent -= value; }
        }
        
        /// <summary>
        /// The List and GetItem events use distinct delegate types, so a delegate instance built
        /// for one cannot be added to the other, though one method with a matching signature can be
        /// wrapped for both.
        /// </summary>
        public event SamplePriceModifiersListCompletedEventHandler SamplePriceModifiersListCompleted {
            add { SamplePriceModifiersListCompletedEvent += value; }
            remove { SamplePriceModifiersListCompletedEvent -= value; }
        }
        
        public event SamplePriceModifiersGetItemCompletedEventHandler SamplePriceModifiersGetItemCompleted {
            add { SamplePriceModifiersGetItemCompletedEvent += value; }
            remove { SamplePriceModifiersGetItemCompletedEvent -= value; }
        }
        
        public event SampleWorkflowListCompletedEventHandler SampleWorkflowListCompleted {
            add { SampleWorkflowListCompletedEvent += value; }
            remove { SampleWorkflowListCompletedEvent -= value; }
        }
        
        public event SampleWorkflowGetItemCompletedEventHandler SampleWorkflowGetItemCompleted {
            add { SampleWorkflowGetItemCompletedEvent += value; }
            remove { SampleWorkflowGetItemCompletedEvent -= value; }
        }
        
        /// <summary>
        /// LogActivityCompleted and IncrementDownloadCountCompleted follow the same pattern,
        /// forwarding to fields with the Event suffix.
        /// </summary>
        public event LogActivityCompletedEventHandler LogActivityCompleted {
            add { LogActivityCompletedEvent += value; }
            remove { LogActivityCompletedEvent -= value; }
        }
        
        public event IncrementDownloadCountCompletedEventHandler IncrementDownloadCountCompleted {
            add { IncrementDownloadCountCompletedEvent += value; }
            remove { IncrementDownloadCountCompletedEvent -= value; }
        }
        
        /// <summary>
        /// The ticket list, schema, detail, add and add-detail events each hold their own handler
        /// list.
        /// </summary>
        public event TicketListCompletedEventHandler TicketListCompleted {
            add { TicketListCompletedEvent += value; }
            remove { TicketListCompletedEvent -= value; }
        }
        
        public event TicketSchemaCompletedEventHandler TicketSchemaCompleted {
            add { TicketSchemaCompletedEvent += value; }
            remove { TicketSchemaCompletedEvent -= value; }
        }
        
        public event TicketDetailCompletedEventHandler TicketDetailCompleted {
            add { TicketDetailCompletedEvent += value; }
            remove { TicketDetailCompletedEvent -= value; }
        }
        
        public event TicketAddCompletedEventHandler TicketAddCompleted {
            add { TicketAddCompletedEvent += value; }
            remove { TicketAddCompletedEvent -= value; }
        }
        
        public event TicketAddDetailCompletedEventHandler TicketAddDetailCompleted {
            add { TicketAddDetailCompletedEvent += value; }
            remove { TicketAddDetailCompletedEvent -= value; }
        }
        
        /// <summary>
        /// This accessor pair follows the same forwarding pattern as the other events.
        /// </summary>
        public event GetServerUTCTimeCompletedEventHandler GetServerUTCTimeCompleted {
            add { GetServerUTCTimeCompletedEvent += value; }
            remove { GetServerUTCTimeCompletedEvent -= value; }
        }
    }
}
